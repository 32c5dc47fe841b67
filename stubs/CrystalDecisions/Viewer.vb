' A stand-in for the Crystal Reports runtime (CrystalDecisions.Windows.Forms): only what MinoLix calls.
' The viewer is a read-only text box that shows the lines its report renders to.
Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.TextBox
        Public Property ActiveViewIndex As Integer
        Public Property ShowParameterPanelButton As Boolean
        Public Property ShowRefreshButton As Boolean
        Public Property ToolPanelView As ToolPanelViewType
        Private mReportSource As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = System.Windows.Forms.ScrollBars.Both
            WordWrap = False
        End Sub

        Public Property ReportSource As Object
            Get
                Return mReportSource
            End Get
            Set(ByVal value As Object)
                mReportSource = value
                Text = String.Join(vbCrLf, DirectCast(value, CrystalReports.Engine.ReportDocument).RenderLines())
            End Set
        End Property
    End Class

End Namespace
