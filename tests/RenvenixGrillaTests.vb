''' <summary>
''' Tests RenvenixGrilla, which builds a DataGrid table style from columns added between InicioSeteo
''' and FinSeteo, binds it to data and moves the cursor between editable cells. Each test gets a
''' fresh form holding the grid and a TextBox that gains focus when navigation leaves the grid.
''' Preparar sets up a five-column layout over the Clientes table. Pintar and Centro render the grid
''' and sample a cell's background. Desde places the cursor, runs one navigation call and reports
''' the resulting cell or "fuera".
''' </summary>
Public Class RenvenixGrillaTests
    Implements IDisposable
    Private ReadOnly Formulario As New Form With {.Size = New Size(600, 300)}
    Private ReadOnly Grilla As New DataGrid With {.Name = "grdClientes", .Dock = DockStyle.Fill}
    ''' <summary>
    ''' Receives focus when navigation leaves the grid; Desde reports "fuera" exactly when this box
    ''' is the active control.
    ''' </summary>
    Private ReadOnly Siguiente As New TextBox
    Private ReadOnly Tabla As DataTable = Clientes()
    Private ReadOnly Renvenix As New RenvenixGrilla
    Private ReadOnly Iconos As New ImageList

    Public Sub New()
        ' The icons are solid red, so the icon column's pixel can be compared with Color.Red; both
        ' list entries hold the same image.
        Dim Rojo As New Bitmap(16, 16)
        Graphics.FromImage(Rojo).Clear(Color.Red)
        Iconos.Images.Add(Rojo)
        Iconos.Images.Add(Rojo)
        Formulario.Controls.Add(Grilla)
        Formulario.Controls.Add(Siguiente)
        ' The form is shown so that focus changes, ActiveControl and DrawToBitmap act on a live
        ' grid.
        Formulario.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Formulario.Dispose()
    End Sub

    ''' <summary>Nombre and Zona are editable unless the whole grid is read-only; Codigo, Activo and Icono never.</summary>
    Private Sub Preparar(ByVal SoloLectura As Boolean, Optional ByVal Registro As String = "")
        Renvenix.ImageList = Iconos
        ' The sixth argument makes the whole grid read-only, as
        ' EnUnaGrillaDeSoloLecturaTodaColumnaCuentaComoDeSoloLectura checks through
        ' Grilla.ReadOnly.
        Renvenix.InicioSeteo(Registro, Grilla, , True, , SoloLectura)
        ' Columns get indexes in call order: Codigo 0, Nombre 1, Zona 2, Activo 3, Icono 4. Only
        ' Nombre and Zona pass False as the seventh argument, so CantColLE is 2 and CantColSL is
        ' 3.
        Renvenix.AgregoColumna("Codigo", "Código", , 50, "0000", HorizontalAlignment.Right)
        Renvenix.AgregoColumna("Nombre", , "(sin nombre)", 120, , , False, 20)
        Renvenix.AgregoColumnaParaColorear("Zona", , , , , , False)
        Renvenix.AgregoColumBool("Activo", , , 40)
        Renvenix.AgregoColumnaIcon("Icono", , , 30)
        Renvenix.FinSeteo("Clientes", Grilla, "Clientes", Tabla)
    End Sub

    Private Function Pintar() As Bitmap
        Dim Imagen As New Bitmap(Grilla.Width, Grilla.Height)
        ' The bitmap captures the cell backgrounds that Centro samples.
        Grilla.DrawToBitmap(Imagen, New Rectangle(Point.Empty, Imagen.Size))
        Return Imagen
    End Function

    Private Function Centro(ByVal Imagen As Bitmap, ByVal Fila As Integer, ByVal Columna As Integer) As Integer
        Dim Celda = Grilla.GetCellBounds(Fila, Columna)
        ' The sample is taken 3 pixels inside the cell's top-left corner, clear of the grid lines.
        Return Imagen.GetPixel(Celda.X + 3, Celda.Y + 3).ToArgb
    End Function

    ''' <summary>Sets the current cell, runs Mover, and returns where the cursor ended, or "fuera" when focus left the grid.</summary>
    Private Function Desde(ByVal Fila As Integer, ByVal Columna As Integer, ByVal Mover As Action) As String
        Grilla.CurrentCell = New DataGridCell(Fila, Columna)
        Formulario.ActiveControl = Grilla
        ' Mono's grid keeps its edit box among its children; closed, it takes no focus.
        Grilla.EndEdit(Grilla.TableStyles(0).GridColumnStyles(Columna), Fila, True)
        Mover()
        If Formulario.ActiveControl Is Siguiente Then Return "fuera"
        ' The result is "row,column", with both values zero-based.
        Return Grilla.CurrentCell.RowNumber & "," & Grilla.CurrentCell.ColumnNumber
    End Function

    <Fact>
    Public Sub ArmaUnEstiloConLasColumnasPedidas()
        Preparar(False)
        Assert.Equal(1, Grilla.TableStyles.Count)
        Dim Estilo = Grilla.TableStyles(0)
        Assert.Same(Estilo, Renvenix.PropEstilo)
        Assert.Equal("Clientes", Estilo.MappingName)
        ' A read-only text column becomes DataGridColorColumn, and an editable text or colour
        ' column becomes DataGridTextBoxColumn. The CType at the next step works only because
        ' DataGridColorColumn is a DataGridTextBoxColumn.
        Assert.Equal({GetType(DataGridColorColumn), GetType(DataGridTextBoxColumn), GetType(DataGridTextBoxColumn), GetType(DataGridColorBoolColumn), GetType(DataGridIconColumn)},
                     Estilo.GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.GetType()))
        Dim Codigo = CType(Estilo.GridColumnStyles(0), DataGridTextBoxColumn)
        ' The header gets two spaces and a tab appended. The "0000" format pads a value such as 7
        ' to "0007".
        Assert.Equal("Código  " & ChrW(9) & "|50|0000|Right|True", String.Join("|", Codigo.HeaderText, Codigo.Width, Codigo.Format, Codigo.Alignment, Codigo.ReadOnly))
        Dim Nombre = CType(Estilo.GridColumnStyles(1), DataGridTextBoxColumn)
        ' With no header given, the column name is used. The edit box is limited to 20 characters.
        Assert.Equal("Nombre|(sin nombre)|20|False", String.Join("|", Nombre.HeaderText, Nombre.NullText, Nombre.TextBox.MaxLength, Nombre.ReadOnly))
        ' The icon column shows "-1" for null even though Preparar passes no null text.
        Assert.Equal("-1", Estilo.GridColumnStyles(4).NullText)
        ' Codigo, Activo and Icono are read-only (3) and Nombre and Zona are editable (2), for 5
        ' columns in all.
        Assert.Equal({3, 2, 5}, {Renvenix.CantColSL, Renvenix.CantColLE, Renvenix.CantColTotal})
        Assert.Equal("Zona", Renvenix.NombreColumna(2))
        Assert.Equal("Clientes", Grilla.CaptionText)
        Assert.True(Grilla.CaptionVisible)
        Assert.Same(Tabla, Grilla.DataSource)
        ' The Clientes table has three rows.
        Assert.Equal(3, Grilla.BindingContext(Tabla).Count)
    End Sub

    <Fact>
    Public Sub EnUnaGrillaDeSoloLecturaTodaColumnaCuentaComoDeSoloLectura()
        Renvenix.InicioSeteo("", Grilla, , True, , True)
        Renvenix.AgregoColumna("Nombre", , , , , , False)
        Renvenix.AgregoColumnaParaColorear("Zona")
        Renvenix.FinSeteo("", Grilla, "Clientes", New DataView(Tabla))
        Assert.True(Grilla.ReadOnly)
        Assert.False(Grilla.CaptionVisible)
        ' Nombre passes False, yet CantColLE is 0, because the grid is read-only.
        Assert.Equal({2, 0}, {Renvenix.CantColSL, Renvenix.CantColLE})
        ' In a read-only grid, text columns become DataGridBrowColumn and colour columns become
        ' CustomDataGridTextBoxColumn.
        Assert.IsType(Of DataGridBrowColumn)(Grilla.TableStyles(0).GridColumnStyles(0))
        Assert.IsType(Of CustomDataGridTextBoxColumn)(Grilla.TableStyles(0).GridColumnStyles(1))
    End Sub

    <Fact>
    Public Sub ConUnDataSetSeEnlazaALaTablaDelPrimerEstilo()
        Dim Datos As New DataSet
        Datos.Tables.Add(Tabla)
        Renvenix.InicioSeteo("", Grilla, , True)
        Renvenix.AgregoColumna("Nombre")
        Renvenix.FinSeteo("Clientes", Grilla, "Clientes", Datos)
        ' Bound to a DataSet, the grid takes "Clientes" as its DataMember, and the first row reads
        ' "Ana".
        Assert.Equal("Clientes", Grilla.DataMember)
        Assert.Equal("Ana", Renvenix.FilaActual(Grilla)("Nombre"))
    End Sub

    <Fact>
    Public Sub CadaTipoDeColumnaPintaComoDiceSuNombre()
        Preparar(False)
        Dim Imagen = Pintar()
        ' The read-only text column and the bool column paint SystemColors.Info. The icon column
        ' paints red in row 1 but not in row 2.
        Assert.Equal(SystemColors.Info.ToArgb, Centro(Imagen, 1, 0))
        Assert.Equal(SystemColors.Info.ToArgb, Centro(Imagen, 1, 3))
        Assert.Equal(Color.Red.ToArgb, Centro(Imagen, 1, 4))
        Assert.NotEqual(Color.Red.ToArgb, Centro(Imagen, 2, 4))

        Renvenix.InicioSeteo("", Grilla, , True, , True)
        Renvenix.AgregoColumna("Nombre")
        Renvenix.FinSeteo("", Grilla, "Clientes", Tabla)
        Grilla.CurrentCell = New DataGridCell(1, 0)
        ' In a read-only grid, moving the cursor selects the whole row and shows no edit box.
        Assert.True(Grilla.IsSelected(1))
        Assert.False(CType(Grilla.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Visible)
    End Sub

    <Fact>
    Public Sub SeteoColorPintaCadaFilaConLosPincelesDelManejador()
        Dim Filas As New List(Of Integer)
        AddHandler Renvenix.SeteoColor,
            Sub(args)
                Filas.Add(args.RowNumber)
                ' Rows whose Zona is "Sur" get a red brush. In the test data that is row 1 but not
                ' row 2, as the asserts below expect.
                If args.Source.List(args.RowNumber)("Zona") = "Sur" Then args.BackBrush = Brushes.Red
            End Sub
        Renvenix.InicioSeteo("", Grilla, , True, , True)
        Renvenix.AgregoColumnaParaColorear("Zona")
        Renvenix.FinSeteo("", Grilla, "Clientes", Tabla)
        Dim Imagen = Pintar()
        ' Distinct is used because painting may raise SeteoColor more than once for the same row.
        Assert.Equal({0, 1, 2}, Filas.Distinct.OrderBy(Function(f) f))
        Assert.Equal(Color.Red.ToArgb, Centro(Imagen, 1, 0))
        Assert.NotEqual(Color.Red.ToArgb, Centro(Imagen, 2, 0))
    End Sub

    <Fact>
    Public Sub ColumnaSiguienteSaltaLasDeSoloLecturaYPasaALaFilaSiguiente()
        Preparar(False)
        ' From Nombre (0,1) the cursor goes to Zona (0,2). From Zona it skips Activo, Icono and
        ' Codigo and lands on Nombre in row 1.
        Assert.Equal("0,2", Desde(0, 1, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3)))
        Assert.Equal("1,1", Desde(0, 2, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3)))
        ' On the last row, passing False as the fifth argument sends focus out of the grid. Adding
        ' Keys.Right instead keeps the cursor in row 2, at Nombre.
        Assert.Equal("fuera", Desde(2, 2, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3, , False)))
        Assert.Equal("2,1", Desde(2, 2, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3, , False, Keys.Right)))
        ' UltimaColumna holds only for Enter; with any other key the scan goes to the last column.
        Assert.Equal("1,1", Desde(0, 1, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3, 1, , Keys.Enter)))
        Assert.Equal("0,2", Desde(0, 1, Sub() Renvenix.ColumnaSiguiente(Formulario, Grilla, 3, 1)))
    End Sub

    <Fact>
    Public Sub ColumnaAnteriorSaltaLasDeSoloLecturaYSubeUnaFila()
        Preparar(False)
        ' From Zona the cursor goes back to Nombre, and from Nombre up to the previous row's Zona.
        ' On row 0 it moves to Zona and does not wrap to another row.
        Assert.Equal("1,1", Desde(1, 2, Sub() Renvenix.ColumnaAnterior(Formulario, Grilla)))
        Assert.Equal("0,2", Desde(1, 1, Sub() Renvenix.ColumnaAnterior(Formulario, Grilla)))
        Assert.Equal("0,2", Desde(0, 1, Sub() Renvenix.ColumnaAnterior(Formulario, Grilla)))
        ' With Nombre the only editable column, the cursor keeps it and only moves up.
        Renvenix.InicioSeteo("", Grilla, , True)
        Renvenix.AgregoColumna("Codigo")
        Renvenix.AgregoColumna("Nombre", , , , , , False)
        Renvenix.AgregoColumBool("Activo")
        Renvenix.FinSeteo("", Grilla, "Clientes", Tabla)
        Assert.Equal("0,1", Desde(1, 1, Sub() Renvenix.ColumnaAnterior(Formulario, Grilla)))
    End Sub

    <Fact>
    Public Sub FilaSiguienteBajaYDesdeLaUltimaVuelveArribaOSale()
        Preparar(False)
        ' The cursor moves down one row in the same column. From the last row it either goes to
        ' (0,2) or leaves the grid, depending on the starting column.
        Assert.Equal("1,2", Desde(0, 2, Sub() Renvenix.FilaSiguiente(Formulario, Grilla, 3)))
        Assert.Equal("0,2", Desde(2, 1, Sub() Renvenix.FilaSiguiente(Formulario, Grilla, 3)))
        Assert.Equal("fuera", Desde(2, 2, Sub() Renvenix.FilaSiguiente(Formulario, Grilla, 3)))
        Assert.Equal("fuera", Desde(2, 4, Sub() Renvenix.FilaSiguiente(Formulario, Grilla, 3)))
    End Sub

    <Fact>
    Public Sub FilaAnteriorSubeYDesdeLaPrimeraVaALaUltima()
        Preparar(False)
        ' The cursor moves up one row. From row 0 at Zona it goes to (2,1), and from (0,0) it
        ' stays where it is.
        Assert.Equal("0,2", Desde(1, 2, Sub() Renvenix.FilaAnterior(Formulario, Grilla, 3)))
        Assert.Equal("2,1", Desde(0, 2, Sub() Renvenix.FilaAnterior(Formulario, Grilla, 3)))
        Assert.Equal("0,0", Desde(0, 0, Sub() Renvenix.FilaAnterior(Formulario, Grilla, 3)))
    End Sub

    <Fact>
    Public Sub LaFilaActualEsLaDelCursor()
        Preparar(False)
        Grilla.CurrentCell = New DataGridCell(1, 1)
        Assert.Equal("Beto", Renvenix.FilaActual(Grilla)("Nombre"))
        ' A grid with no data source gives Nothing.
        Assert.Null(Renvenix.FilaActual(New DataGrid))
    End Sub

    <Fact>
    Public Sub LosAnchosGrabadosVuelvenAlPrepararLaMismaGrilla()
        ' "Pruebas" is the key under which GrabarSeteo stores the column widths and InicioSeteo
        ' reads them back.
        Preparar(False, "Pruebas")
        Grilla.TableStyles(0).GridColumnStyles(1).Width = 200
        Renvenix.GrabarSeteo("Pruebas", Grilla)
        Dim Otra As New RenvenixGrilla
        Otra.InicioSeteo("Pruebas", Grilla, , True)
        Otra.AgregoColumna("Codigo")
        Otra.AgregoColumna("Nombre")
        Otra.FinSeteo("", Grilla, "Clientes", Tabla)
        ' Codigo's 50 and Nombre's 200 both come from the saved settings, since Otra passes no
        ' widths. Without them Codigo would be 75, as the check below shows.
        Assert.Equal({50, 200}, Grilla.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.Width))
        ' Without Registro nothing is read back.
        Otra.InicioSeteo("", Grilla, , True)
        Otra.AgregoColumna("Codigo")
        Otra.FinSeteo("", Grilla, "Clientes")
        Assert.Equal(75, Grilla.TableStyles(0).GridColumnStyles(0).Width)
    End Sub
End Class
