''' <summary>
''' The column styles that RenvenixGrilla adds to its table style.
''' </summary>
Public Class PaintRowEventArgs
    Inherits EventArgs
    Public RowNumber As Integer
    Public Source As CurrencyManager
    ' The handler of PaintRow may replace these, and the cell is painted with what it leaves.
    Public BackBrush As Brush
    Public ForeBrush As Brush
End Class

''' <summary>A text column that raises PaintRow before painting each cell.</summary>
Public Class CustomDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn
    Event PaintRow(ByVal args As PaintRowEventArgs)

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim args As New PaintRowEventArgs With {.RowNumber = rowNum, .Source = source, .BackBrush = backBrush, .ForeBrush = foreBrush}
        RaiseEvent PaintRow(args)
        MyBase.Paint(g, bounds, source, rowNum, args.BackBrush, args.ForeBrush, alignToRight)
    End Sub
End Class

''' <summary>A text column of a read-only grid: entering a cell selects its row and opens no edit box.</summary>
Public Class DataGridBrowColumn
    Inherits DataGridTextBoxColumn

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal displayText As String, ByVal cellIsVisible As Boolean)
        DataGridTableStyle.DataGrid.Select(rowNum)
    End Sub
End Class

''' <summary>A text column painted in its own colours.</summary>
Public Class DataGridColorColumn
    Inherits DataGridTextBoxColumn
    Private Fondo, Letra As Brush

    Sub New(ByVal backColor As Color, ByVal foreColor As Color)
        Fondo = New SolidBrush(backColor)
        Letra = New SolidBrush(foreColor)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        MyBase.Paint(g, bounds, source, rowNum, Fondo, Letra, alignToRight)
    End Sub
End Class

''' <summary>A check box column painted on its own back colour.</summary>
Public Class DataGridColorBoolColumn
    Inherits DataGridBoolColumn
    Private Fondo As Brush

    Sub New(ByVal backColor As Color)
        Fondo = New SolidBrush(backColor)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        MyBase.Paint(g, bounds, source, rowNum, Fondo, foreBrush, alignToRight)
    End Sub
End Class

''' <summary>A column that shows the image of the list whose index is the cell's value, or NullText.</summary>
Public Class DataGridIconColumn
    Inherits DataGridTextBoxColumn
    Private Iconos As ImageList

    Sub New(ByVal Imagenes As ImageList)
        Iconos = Imagenes
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim Valor As Object = GetColumnValueAtRow(source, rowNum)
        g.FillRectangle(backBrush, bounds)
        If IsNumeric(Valor) AndAlso Valor >= 0 AndAlso Valor < Iconos.Images.Count Then
            g.DrawImage(Iconos.Images(CInt(Valor)), bounds.X, bounds.Y)
        Else
            g.DrawString(NullText, DataGridTableStyle.DataGrid.Font, foreBrush, bounds.X, bounds.Y)
        End If
    End Sub
End Class
