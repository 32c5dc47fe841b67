' A stand-in for the Crystal Reports runtime (CrystalDecisions.Shared): only what MinoLix calls.
Namespace CrystalDecisions.Shared

    Public Class ConnectionInfo
        Public Property ServerName As String
        Public Property DatabaseName As String
        Public Property UserID As String
        Public Property Password As String
        Public Function Clone() As ConnectionInfo
            Return CType(MemberwiseClone(), ConnectionInfo)
        End Function
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Enum ParameterType
        ReportParameter
    End Enum

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterDiscreteValue)
    End Class

    Public Class ParameterField
        Public Property ParameterFieldName As String
        Public Property ParameterType As ParameterType
        Public Property CurrentValues As New ParameterValues
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)
    End Class

    Public Enum SortDirection
        AscendingOrder
        DescendingOrder
    End Enum

    Public Enum SortFieldType
        RecordSortField
        GroupbyField
    End Enum

    Public Enum ExportDestinationType
        DiskFile
    End Enum

    ''' <summary>
    ''' Only PDF is defined here, and only DiskFile at 610. The real enumerations also hold other
    ''' formats, such as Word and Excel, and other destinations.
    ''' </summary>
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String
    End Class

    Public Class ExportOptions
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatType As ExportFormatType
        Public Property DestinationOptions As Object
    End Class

End Namespace
