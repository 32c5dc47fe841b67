' A stand-in for the Crystal Reports runtime (CrystalDecisions.CrystalReports.Engine): only what MinoLix
' calls. It loads the stand-in's own XML report definition (see the README), keeps every setting made on
' it, and renders it as lines of text, which it exports to PDF, prints, or hands to the viewer. No
' formula is evaluated and no database is queried.
Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>A list whose items are found by index or by name; an unknown one throws.</summary>
    Public Class NamedList(Of T)
        Inherits List(Of T)
        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As T
            Get
                For Each Found As Object In Me
                    If Found.Name = Name Then Return DirectCast(Found, T)
                Next
                Throw New ArgumentException("Invalid name: " & Name)
            End Get
        End Property
    End Class

    Public Class FieldDefinition
        Public Property Name As String
        Public Property TableName As String
        Public Overrides Function ToString() As String
            Return "{" & TableName & "." & Name & "}"
        End Function
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String
        Public Property Text As String
    End Class

    Public Class ParameterFieldDefinition
        Public Property ParameterFieldName As String
        Friend CurrentValues As New ParameterValues
        Public Sub ApplyCurrentValues(ByVal Values As ParameterValues)
            CurrentValues = Values
        End Sub
    End Class

    Public Class SortField
        Public Property Field As FieldDefinition
        Public Property SortDirection As SortDirection
        Public Property SortType As SortFieldType
    End Class

    Public Class SortFields
        Inherits List(Of SortField)
    End Class

    Public Class Group
        Public Property ConditionField As FieldDefinition
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New List(Of ParameterFieldDefinition)
        Public ReadOnly Property SortFields As New SortFields
        Public ReadOnly Property Groups As New List(Of Group)
        Public ReadOnly Property FormulaFields As New NamedList(Of FormulaFieldDefinition)
        Public Property RecordSelectionFormula As String
    End Class

    Public Class Table
        Public Property Name As String
        Public Property Location As String
        Public ReadOnly Property Fields As New NamedList(Of FieldDefinition)
        Public Property LogOnInfo As New TableLogOnInfo
        Friend Data As DataTable
        Public Sub ApplyLogOnInfo(ByVal Info As TableLogOnInfo)
            LogOnInfo = Info
        End Sub
        Public Sub SetDataSource(ByVal Datos As DataTable)
            Data = Datos
        End Sub
    End Class

    Public Class Tables
        Inherits NamedList(Of Table)
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class ObjectFormat
        Public Property EnableSuppress As Boolean
    End Class

    Public Class SectionFormat
        Public Property EnableSuppress As Boolean
    End Class

    Public Class ReportObject
        Public Property Name As String
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public ReadOnly Property ObjectFormat As New ObjectFormat
        Friend Overridable Sub Render(ByVal Lines As List(Of String))
            Lines.Add("  " & Name & " [" & Left & "," & Top & " " & Width & "x" & Height & "]")
        End Sub
    End Class

    Public Class TextObject
        Inherits ReportObject
        Friend Text As String
        Friend Overrides Sub Render(ByVal Lines As List(Of String))
            MyBase.Render(Lines)
            Lines.Add("    " & Text)
        End Sub
    End Class

    Public Class FieldObject
        Inherits ReportObject
        Friend Field As FieldDefinition
        Friend Table As Table
        Friend Font As Font
        Public Sub ApplyFont(ByVal Fuente As Font)
            Font = Fuente
        End Sub
        Friend Overrides Sub Render(ByVal Lines As List(Of String))
            MyBase.Render(Lines)
            If Font IsNot Nothing Then Lines(Lines.Count - 1) &= " " & Font.OriginalFontName & " " & Font.SizeInPoints & " " & Font.Style.ToString
            ' Rows print in the DataTable's own order, every one of them. The sort fields and
            ' groups are only listed, never applied, while the real engine orders and groups the
            ' records.
            If Table.Data Is Nothing Then Return
            For Each Row As DataRow In Table.Data.Rows
                Lines.Add("    " & Row(Field.Name).ToString)
            Next
        End Sub
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Friend Subreport As ReportDocument
        Public ReadOnly Property SubreportName As String
            Get
                Return Subreport.Name
            End Get
        End Property
        Public Function OpenSubreport(ByVal Name As String) As ReportDocument
            If Name <> SubreportName Then Throw New ArgumentException("Invalid subreport name: " & Name)
            Return Subreport
        End Function
        Friend Overrides Sub Render(ByVal Lines As List(Of String))
            MyBase.Render(Lines)
            Lines.AddRange(Subreport.RenderLines().Select(Function(Line) "    " & Line))
        End Sub
    End Class

    Public Class Section
        Public Property Name As String
        Public Property Height As Integer
        Public ReadOnly Property SectionFormat As New SectionFormat
        Friend ReadOnly ReportObjects As New List(Of ReportObject)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property ReportObjects As New NamedList(Of ReportObject)
        Public ReadOnly Property Sections As New NamedList(Of Section)
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    Public Class ReportDocument
        Public Property Name As String
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property ExportOptions As New ExportOptions

        ''' <summary>True from Load until Close.</summary>
        Public ReadOnly Property IsLoaded As Boolean

        Public Sub Load(ByVal Path As String)
            Read(XElement.Load(Path))
            _IsLoaded = True
        End Sub

        ''' <summary>Releases the loaded report: its tables let go of their data.</summary>
        Public Sub Close()
            For Each Tabla In Database.Tables
                Tabla.SetDataSource(Nothing)
            Next
            _IsLoaded = False
        End Sub

        Private Sub Read(ByVal Report As XElement)
            Name = Report.@Name
            For Each Element In Report.<Table>
                Dim Tabla As New Table With {.Name = Element.@Name, .Location = Element.@Location}
                For Each Field In Element.<Field>
                    Tabla.Fields.Add(New FieldDefinition With {.Name = Field.@Name, .TableName = Tabla.Name})
                Next
                Database.Tables.Add(Tabla)
            Next
            For Each Element In Report.<Parameter>
                DataDefinition.ParameterFields.Add(New ParameterFieldDefinition With {.ParameterFieldName = Element.@Name})
            Next
            For Each Element In Report.<Formula>
                DataDefinition.FormulaFields.Add(New FormulaFieldDefinition With {.Name = Element.@Name, .Text = Element.@Text})
            Next
            ' Sort direction is not read from the XML, so every sort loaded here is
            ' AscendingOrder, the enum's first value, whatever the real report design holds.
            For Each Element In Report.<Sort>
                DataDefinition.SortFields.Add(New SortField With {.Field = Database.Tables(Element.@Table).Fields(Element.@Field),
                    .SortType = If(Element.@Type = "Group", SortFieldType.GroupbyField, SortFieldType.RecordSortField)})
            Next
            For Each Element In Report.<Group>
                DataDefinition.Groups.Add(New Group With {.ConditionField = Database.Tables(Element.@Table).Fields(Element.@Field)})
            Next
            For Each Element In Report.<Section>
                Dim Seccion As New Section With {.Name = Element.@Name, .Height = Val(Element.@Height)}
                For Each Item In Element.Elements
                    Dim Objeto As ReportObject
                    Select Case Item.Name.LocalName
                        Case "Text"
                            Objeto = New TextObject With {.Text = Item.@Text}
                        Case "Field"
                            Objeto = New FieldObject With {.Table = Database.Tables(Item.@Table), .Field = Database.Tables(Item.@Table).Fields(Item.@Column)}
                        Case "Subreport"
                            Dim Subreport As New ReportDocument
                            Subreport.Read(Item.<Report>.Single)
                            Objeto = New SubreportObject With {.Subreport = Subreport}
                        Case Else
                            Throw New FormatException("Unknown report object: " & Item.Name.LocalName)
                    End Select
                    With Objeto
                        .Name = Item.@Name
                        .Left = Val(Item.@Left)
                        .Top = Val(Item.@Top)
                        .Width = Val(Item.@Width)
                        .Height = Val(Item.@Height)
                    End With
                    Seccion.ReportObjects.Add(Objeto)
                    ReportDefinition.ReportObjects.Add(Objeto)
                Next
                ReportDefinition.Sections.Add(Seccion)
            Next
        End Sub

        ''' <summary>The report as lines of text: its data sources and settings, then what each shown section shows.</summary>
        Friend Function RenderLines() As List(Of String)
            Dim Lines As New List(Of String) From {"Report " & Name}
            For Each Tabla In Database.Tables
                If Tabla.Data IsNot Nothing Then
                    Lines.Add("Table " & Tabla.Name & ": " & Tabla.Data.Rows.Count & " rows of DataTable " & Tabla.Data.TableName)
                Else
                    With Tabla.LogOnInfo.ConnectionInfo
                        Lines.Add("Table " & Tabla.Name & ": " & Tabla.Location & " on " & .ServerName & " as " & .UserID)
                    End With
                End If
            Next
            For Each Parametro In DataDefinition.ParameterFields
                Lines.Add("Parameter " & Parametro.ParameterFieldName & " = " & String.Join(", ", Parametro.CurrentValues.Select(Function(Valor) Valor.Value)))
            Next
            Lines.Add("Selection: " & DataDefinition.RecordSelectionFormula)
            For Each Formula In DataDefinition.FormulaFields
                Lines.Add("Formula " & Formula.Name & ": " & Formula.Text)
            Next
            For Each Orden In DataDefinition.SortFields
                Lines.Add("Sort " & Orden.Field.ToString & " " & Orden.SortDirection.ToString & " " & Orden.SortType.ToString)
            Next
            For i = 0 To DataDefinition.Groups.Count - 1
                Lines.Add("Group " & i & ": " & DataDefinition.Groups(i).ConditionField.ToString)
            Next
            For Each Seccion In ReportDefinition.Sections.Where(Function(S) Not S.SectionFormat.EnableSuppress)
                Lines.Add("Section " & Seccion.Name & ", height " & Seccion.Height)
                For Each Objeto In Seccion.ReportObjects.Where(Function(O) Not O.ObjectFormat.EnableSuppress)
                    Objeto.Render(Lines)
                Next
            Next
            Return Lines
        End Function

        ''' <summary>Writes the rendered lines to ExportOptions' disk file as a PDF, the only format here.</summary>
        Public Sub Export()
            If ExportOptions.ExportFormatType <> ExportFormatType.PortableDocFormat Then Throw New NotSupportedException("Export format")
            PdfWriter.Write(DirectCast(ExportOptions.DestinationOptions, DiskFileDestinationOptions).DiskFileName, RenderLines())
        End Sub

        ''' <summary>Prints the rendered lines on PrintOptions.PrinterName, or the default printer when it is
        ''' empty. The page range is not applied: MinoLix always prints every page.</summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            Dim Lines = RenderLines(), Printed As Integer = 0
            Using Document As New Drawing.Printing.PrintDocument
                If PrintOptions.PrinterName <> "" Then Document.PrinterSettings.PrinterName = PrintOptions.PrinterName
                If Not Document.PrinterSettings.IsValid Then Throw New InvalidOperationException("Invalid printer: " & Document.PrinterSettings.PrinterName)
                If nCopies > 0 Then Document.PrinterSettings.Copies = CShort(nCopies)
                Document.PrinterSettings.Collate = collated
                AddHandler Document.PrintPage,
                    Sub(Sender, e)
                        Using Fuente As New Font("Courier New", 10)
                            Dim Y As Single = e.MarginBounds.Top
                            Do While Printed < Lines.Count AndAlso Y + Fuente.Height <= e.MarginBounds.Bottom
                                e.Graphics.DrawString(Lines(Printed), Fuente, Brushes.Black, e.MarginBounds.Left, Y)
                                Y += Fuente.Height
                                Printed += 1
                            Loop
                        End Using
                        e.HasMorePages = Printed < Lines.Count
                    End Sub
                Document.Print()
            End Using
        End Sub
    End Class

    ''' <summary>Writes lines of text as a plain PDF file: Helvetica, 60 lines to an A4 page.</summary>
    Friend Module PdfWriter
        Sub Write(ByVal Path As String, ByVal Lines As List(Of String))
            Const PerPage As Integer = 60
            Dim Pages = Math.Max(1, CInt(Math.Ceiling(Lines.Count / PerPage)))
            Dim Objects As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
            Dim Kids As New List(Of String)
            For Page = 0 To Pages - 1
                Dim Content As New Text.StringBuilder("BT /F1 10 Tf 12 TL 40 800 Td")
                For Each Line In Lines.Skip(Page * PerPage).Take(PerPage)
                    Content.Append(" (" & Line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
                Next
                Content.Append(" ET")
                Kids.Add((Objects.Count + 1) & " 0 R")
                Objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (Objects.Count + 2) & " 0 R >>")
                Objects.Add("<< /Length " & Content.Length & " >>" & vbLf & "stream" & vbLf & Content.ToString & vbLf & "endstream")
            Next
            Objects(1) = "<< /Type /Pages /Kids [" & String.Join(" ", Kids) & "] /Count " & Pages & " >>"
            ' Latin-1 writes one byte a character, so string lengths are byte offsets.
            Dim Pdf As New Text.StringBuilder("%PDF-1.4" & vbLf), Offsets As New List(Of Integer)
            For i = 0 To Objects.Count - 1
                Offsets.Add(Pdf.Length)
                Pdf.Append((i + 1) & " 0 obj" & vbLf & Objects(i) & vbLf & "endobj" & vbLf)
            Next
            Dim Xref = Pdf.Length
            Pdf.Append("xref" & vbLf & "0 " & (Objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each Offset In Offsets
                Pdf.Append(Offset.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            Pdf.Append("trailer << /Size " & (Objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & Xref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllText(Path, Pdf.ToString, Text.Encoding.GetEncoding(28591))
        End Sub
    End Module

End Namespace
