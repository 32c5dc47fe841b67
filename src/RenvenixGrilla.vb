''' <summary>
''' Builds the column layout of a Windows Forms DataGrid and then moves its current cell by
''' keyboard-style rules. The calls must come in order: InicioSeteo resets the column counters,
''' picks the table style Estilo and loads any saved widths into Configuracion; the Agrego methods
''' then add column styles to Estilo in display order, each counted as read-only or editable; and
''' one FinSeteo overload attaches Estilo to the grid, applies the widths and may bind data.
''' GrabarSeteo writes the current widths back for the next InicioSeteo. The navigation methods rely
''' on CantColTotal and on TableStyles(0) of the grid, so they assume the style built here is the
''' grid's first one.
''' </summary>
Public Class RenvenixGrilla
    Event SeteoColor(ByVal args As PaintRowEventArgs)
    ''' <summary>
    ''' The table style that every Agrego call adds to and that TerminoSeteo attaches to the grid;
    ''' NombreColumna and PropEstilo read it directly.
    ''' </summary>
    Private Estilo As System.Windows.Forms.DataGridTableStyle
    ''' <summary>
    ''' Counters kept by SumoColumna; their sum, CantColTotal, is the column count that the
    ''' navigation methods use, so it only matches the grid if every column goes through an Agrego
    ''' method.
    ''' </summary>
    Private ColSolLec, ColEscribible As Integer, GriSoloLec As Boolean
    Private Configuracion As String
    Property ImageList() As ImageList
        Get
            Return Iconos
        End Get
        Set(ByVal Valor As ImageList)
            Iconos = Valor
        End Set
    End Property
    ''' <summary>
    ''' Passed to each DataGridIconColumn when it is created, so ImageList has to be set before
    ''' AgregoColumnaIcon is called.
    ''' </summary>
    Private WithEvents Iconos As ImageList

    Public ReadOnly Property CantColSL() As Integer
        Get
            Return ColSolLec
        End Get
    End Property
    Public ReadOnly Property CantColLE() As Integer
        Get
            Return ColEscribible
        End Get
    End Property
    Public ReadOnly Property CantColTotal() As Integer
        Get
            Return ColSolLec + ColEscribible
        End Get
    End Property
    ''' <summary>
    ''' Columna is a zero-based index into Estilo's column styles, in the order the Agrego calls
    ''' added them; an index outside that range throws.
    ''' </summary>
    Public ReadOnly Property NombreColumna(ByVal Columna As Integer) As String
        Get
            Return Estilo.GridColumnStyles(Columna).MappingName
        End Get
    End Property
    ''' <summary>
    ''' When the whole grid was started read-only, every column counts as read-only, whatever the
    ''' column itself asks for.
    ''' </summary>
    Private Sub SumoColumna(ByVal SoloLectura As Boolean)
        If GriSoloLec = True Or SoloLectura = True Then
            ColSolLec = ColSolLec + 1
        Else
            ColEscribible = ColEscribible + 1
        End If


    End Sub
    ''' <summary>
    ''' Resets both counters, so this call begins a new layout; with Limpiar the grid's existing
    ''' table styles are removed, which makes the style added later TableStyles(0).
    ''' </summary>
    Sub InicioSeteo(ByVal Registro As String, ByVal Grilla As DataGrid, Optional ByRef TablaEstilo As System.Windows.Forms.DataGridTableStyle = Nothing, Optional ByVal Limpiar As Boolean = False, Optional ByVal AltoFila As Integer = 16, Optional ByVal SoloLectura As Boolean = False, Optional ByVal Configuracion As String = "")
        GriSoloLec = SoloLectura
        Grilla.ReadOnly = SoloLectura
        ColSolLec = 0
        ColEscribible = 0
        If Limpiar = True Then
            Grilla.TableStyles.Clear()
        End If
        If TablaEstilo Is Nothing Then
            Estilo = New DataGridTableStyle
        Else
            Estilo = TablaEstilo
        End If
        ' PreferredRowHeight is set on the reused style too, so a TablaEstilo passed in takes
        ' AltoFila (16 by default).
        Estilo.PreferredRowHeight = AltoFila
        ' The column widths saved by GrabarSeteo for this grid, or the Configuracion given.
        Me.Configuracion = Configuracion
        If Registro <> "" Then
            ' The Configuracion passed here is the parameter, not the field, so it is the fallback
            ' used when the registry has no value under this section and Grilla.Name.
            Me.Configuracion = GetSetting(Application.ProductName, Registro, Grilla.Name, Configuracion)
        End If

    End Sub
    Sub AgregoColumna(ByVal Campo As String, Optional ByVal Cabezal As String = "",
           Optional ByVal ValorDefecto As String = "",
           Optional ByVal Ancho As Short = 75,
           Optional ByVal Formato As String = "", Optional ByVal Alineacion As HorizontalAlignment = HorizontalAlignment.Left,
           Optional ByVal SoloLectura As Boolean = True, Optional ByVal LargoCampo As Short = 0)


        ' An empty header falls back to the field name.
        If Cabezal.Equals("") Then
            Cabezal = Campo
        End If
        SumoColumna(SoloLectura)
        ' Three column types are possible: a DataGridBrowColumn when the whole grid is read-only,
        ' a DataGridColorColumn built with the Info colors for a read-only column in an editable
        ' grid, and a plain DataGridTextBoxColumn for an editable column.
        If GriSoloLec Then
            Dim Texto As New DataGridBrowColumn
            With Texto
                .MappingName = Campo
                If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                    ' Right-aligned columns get two spaces and a tab after the header text.
                    .HeaderText = Cabezal & "  " & vbTab
                Else
                    .HeaderText = Cabezal
                End If
                .Format = Formato
                .Alignment = Alineacion
                .ReadOnly = SoloLectura
                ' ValorDefecto is the text shown for null values, not a value written into the
                ' data.
                .NullText = ValorDefecto
                .Width = Ancho
                ' Zero or a negative LargoCampo leaves the edit box length unlimited.
                If LargoCampo > 0 Then
                    .TextBox.MaxLength = LargoCampo
                End If
            End With
            Estilo.GridColumnStyles.Add(Texto)
        Else
            If SoloLectura Then
                Dim Texto As New DataGridColorColumn(SystemColors.Info, SystemColors.InfoText)
                With Texto
                    .MappingName = Campo
                    If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                        .HeaderText = Cabezal & "  " & vbTab
                    Else
                        .HeaderText = Cabezal
                    End If
                    .Format = Formato
                    .Alignment = Alineacion
                    .ReadOnly = SoloLectura
                    .NullText = ValorDefecto
                    .Width = Ancho
                    If LargoCampo > 0 Then
                        .TextBox.MaxLength = LargoCampo
                    End If
                End With
                Estilo.GridColumnStyles.Add(Texto)
            Else
                Dim Texto As New DataGridTextBoxColumn
                With Texto
                    .MappingName = Campo
                    If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                        .HeaderText = Cabezal & "  " & vbTab
                    Else
                        .HeaderText = Cabezal
                    End If
                    .Format = Formato
                    .Alignment = Alineacion
                    .ReadOnly = SoloLectura
                    .NullText = ValorDefecto
                    .Width = Ancho
                    If LargoCampo > 0 Then
                        .TextBox.MaxLength = LargoCampo
                    End If
                End With
                Estilo.GridColumnStyles.Add(Texto)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Works like AgregoColumna, except that in a read-only grid the column is a
    ''' CustomDataGridTextBoxColumn whose PaintRow is routed to the SeteoColor event; in an editable
    ''' grid no handler is attached, so SeteoColor is never raised for that column.
    ''' </summary>
    Sub AgregoColumnaParaColorear(ByVal Campo As String, Optional ByVal Cabezal As String = "",
         Optional ByVal ValorDefecto As String = "",
         Optional ByVal Ancho As Short = 75,
         Optional ByVal Formato As String = "", Optional ByVal Alineacion As HorizontalAlignment = HorizontalAlignment.Left,
         Optional ByVal SoloLectura As Boolean = True, Optional ByVal LargoCampo As Short = 0)


        If Cabezal.Equals("") Then
            Cabezal = Campo
        End If
        SumoColumna(SoloLectura)
        If GriSoloLec Then
            Dim Texto As New CustomDataGridTextBoxColumn
            With Texto
                .MappingName = Campo
                If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                    .HeaderText = Cabezal & "  " & vbTab
                Else
                    .HeaderText = Cabezal
                End If
                .Format = Formato
                .Alignment = Alineacion
                .ReadOnly = SoloLectura
                .NullText = ValorDefecto
                .Width = Ancho
                If LargoCampo > 0 Then
                    .TextBox.MaxLength = LargoCampo
                End If
                ' Each such column adds its own handler, so with several of them SeteoColor is
                ' raised once per column that raises PaintRow.
                AddHandler .PaintRow, AddressOf EstablecerColores
            End With
            Estilo.GridColumnStyles.Add(Texto)
        Else
            If SoloLectura Then
                Dim Texto As New DataGridColorColumn(SystemColors.Info, SystemColors.InfoText)
                With Texto
                    .MappingName = Campo
                    If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                        .HeaderText = Cabezal & "  " & vbTab
                    Else
                        .HeaderText = Cabezal
                    End If
                    .Format = Formato
                    .Alignment = Alineacion
                    .ReadOnly = SoloLectura
                    .NullText = ValorDefecto
                    .Width = Ancho
                    If LargoCampo > 0 Then
                        .TextBox.MaxLength = LargoCampo
                    End If
                End With
                Estilo.GridColumnStyles.Add(Texto)
            Else
                Dim Texto As New DataGridTextBoxColumn
                With Texto
                    .MappingName = Campo
                    If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                        .HeaderText = Cabezal & "  " & vbTab
                    Else
                        .HeaderText = Cabezal
                    End If
                    .Format = Formato
                    .Alignment = Alineacion
                    .ReadOnly = SoloLectura
                    .NullText = ValorDefecto
                    .Width = Ancho
                    If LargoCampo > 0 Then
                        .TextBox.MaxLength = LargoCampo
                    End If
                End With
                Estilo.GridColumnStyles.Add(Texto)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Passes the column's PaintRowEventArgs unchanged to the form's SeteoColor handler, which can
    ''' set the colors through it.
    ''' </summary>
    Private Sub EstablecerColores(ByVal args As PaintRowEventArgs)
        RaiseEvent SeteoColor(args)
    End Sub
    ''' <summary>
    ''' Typed as Object; whatever is assigned replaces Estilo, so later Agrego calls and FinSeteo
    ''' act on the new value.
    ''' </summary>
    Property PropEstilo() As Object
        Get
            Return Estilo
        End Get
        Set(ByVal value As Object)
            Estilo = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the text columns, the column type here depends only on SoloLectura, not on whether
    ''' the whole grid is read-only, although SumoColumna still counts it by both.
    ''' </summary>
    Sub AgregoColumBool(ByVal Campo As String, Optional ByVal Cabezal As String = "",
           Optional ByVal ValorDefecto As Boolean = False,
           Optional ByVal Ancho As Short = 75, Optional ByVal Alineacion As HorizontalAlignment = HorizontalAlignment.Left,
           Optional ByVal SoloLectura As Boolean = True)
        SumoColumna(SoloLectura)
        If Cabezal.Equals("") Then
            Cabezal = Campo
        End If
        If SoloLectura Then
            Dim Bool As New DataGridColorBoolColumn(SystemColors.Info)
            With Bool
                .MappingName = Campo
                If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                    .HeaderText = Cabezal & "  " & vbTab
                Else
                    .HeaderText = Cabezal
                End If
                .Alignment = Alineacion
                .ReadOnly = SoloLectura
                .Width = Ancho
                .TrueValue = True
                .FalseValue = False
                ' With AllowNull False the check box has only the two states True and False.
                .AllowNull = False
            End With
            Estilo.GridColumnStyles.Add(Bool)
        Else
            Dim Bool As New DataGridBoolColumn()
            With Bool
                .MappingName = Campo
                If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                    .HeaderText = Cabezal & "  " & vbTab
                Else
                    .HeaderText = Cabezal
                End If
                .Alignment = Alineacion
                .ReadOnly = SoloLectura
                .Width = Ancho
                .TrueValue = True
                .FalseValue = False
                .AllowNull = False
            End With
            Estilo.GridColumnStyles.Add(Bool)
        End If
    End Sub

    Sub AgregoColumnaIcon(ByVal Campo As String, Optional ByVal Cabezal As String = "",
           Optional ByVal ValorDefecto As Int32 = -1,
           Optional ByVal Ancho As Short = 75, Optional ByVal Alineacion As HorizontalAlignment = HorizontalAlignment.Left,
           Optional ByVal SoloLectura As Boolean = True)
        ' The column is the same type in every case; SoloLectura only sets its ReadOnly flag and
        ' the counters.
        Dim Columna As New DataGridIconColumn(Iconos)
        SumoColumna(SoloLectura)
        If Cabezal.Equals("") Then
            Cabezal = Campo
        End If
        With Columna
            .MappingName = Campo
            If Alineacion = Windows.Forms.HorizontalAlignment.Right Then
                .HeaderText = Cabezal & "  " & vbTab
            Else
                .HeaderText = Cabezal
            End If
            .Alignment = Alineacion
            .ReadOnly = SoloLectura
            ' The numeric ValorDefecto becomes the null text, so by default nulls show as -1.
            .NullText = ValorDefecto
            .Width = Ancho

        End With
        Estilo.GridColumnStyles.Add(Columna)

    End Sub
    Sub FinSeteo(ByVal Titulo As String, ByRef Grilla As DataGrid, ByVal Tabla As String)
        TerminoSeteo(Titulo, Grilla, Tabla)
    End Sub
    ''' <summary>
    ''' These overloads differ only in the data bound after TerminoSeteo; a DataTable or DataView is
    ''' bound with an empty data member.
    ''' </summary>
    Sub FinSeteo(ByVal Titulo As String, ByRef Grilla As DataGrid, ByVal Tabla As String, ByVal Datos As DataTable)
        TerminoSeteo(Titulo, Grilla, Tabla)
        Grilla.SetDataBinding(Datos, "")
    End Sub
    Sub FinSeteo(ByVal Titulo As String, ByRef Grilla As DataGrid, ByVal Tabla As String, ByVal Datos As DataView)
        TerminoSeteo(Titulo, Grilla, Tabla)
        Grilla.SetDataBinding(Datos, "")
    End Sub
    Sub FinSeteo(ByVal Titulo As String, ByRef Grilla As DataGrid, ByVal Tabla As String, ByVal Datos As DataSet)
        TerminoSeteo(Titulo, Grilla, Tabla)
        ' A DataSet is bound with the mapping name of the grid's first table style as its member.
        ' This is Tabla when InicioSeteo cleared the styles, so Tabla must then name a table of
        ' the DataSet.
        Grilla.SetDataBinding(Datos, Grilla.TableStyles(0).MappingName)

    End Sub
    ''' <summary>
    ''' Adding Estilo to the grid comes before the widths are applied, and the widths therefore
    ''' overwrite the Ancho values given to the Agrego calls.
    ''' </summary>
    Private Sub TerminoSeteo(ByVal Titulo As String, ByRef Grilla As DataGrid, ByVal Tabla As String)

        ' The grid applies the style only to a list whose name matches this MappingName, for
        ' example the DataTable's TableName.
        Estilo.MappingName = Tabla
        Grilla.TableStyles.Add(Estilo)
        Grilla.RowHeaderWidth = 20
        ' An empty title hides the caption bar instead of showing an empty one.
        If Titulo.Equals("") Then
            Grilla.CaptionVisible = False
        Else
            Grilla.CaptionText = Titulo
            Grilla.CaptionVisible = True
        End If
        ' Widths in column order, as "75;120;40"; an empty text keeps the widths given.
        If Configuracion <> "" Then
            Dim Anchos() As String = Configuracion.Split(";"c)
            ' Taking the minimum lets the saved text and the column count differ. "75;120" on
            ' three columns sets only the first two, and the third keeps its Ancho. An entry that
            ' is not a number makes CInt throw.
            For i As Integer = 0 To Math.Min(Anchos.Length, Estilo.GridColumnStyles.Count) - 1
                Estilo.GridColumnStyles(i).Width = CInt(Anchos(i))
            Next
        End If

    End Sub
    ''' <summary>
    ''' Saves the column widths of the grid's first table style for the next InicioSeteo of the same
    ''' grid, under section Registro and key Grilla.Name. An empty Registro saves nothing.
    ''' </summary>
    Sub GrabarSeteo(ByVal Registro As String, ByVal Grilla As DataGrid)
        If Registro = "" Then Exit Sub
        ' The array has one entry per column style, and each Width is stored as text. With no
        ' columns it is empty, Join gives "", and the next InicioSeteo then keeps the given
        ' widths.
        Dim Anchos(Grilla.TableStyles(0).GridColumnStyles.Count - 1) As String
        For i As Integer = 0 To Anchos.Length - 1
            Anchos(i) = Grilla.TableStyles(0).GridColumnStyles(i).Width
        Next
        SaveSetting(Application.ProductName, Registro, Grilla.Name, String.Join(";", Anchos))
    End Sub
    ''' <summary>
    ''' Moves to the next editable column, searching cyclically through columns 0 to UltimaColumna.
    ''' When the search wraps to a column at or before the current one, it goes down a row, or
    ''' leaves the grid on the last row when AgregarFila is False.
    ''' </summary>
    Sub ColumnaSiguiente(ByVal Formulario As Form, ByVal Grilla As DataGrid, ByVal TotalFilas As Integer,
        Optional ByVal UltimaColumna As Integer = 32767, Optional ByVal AgregarFila As Boolean = True,
          Optional ByVal Tecla As Integer = -1)


        Dim ColumnaActual, ColumnaNueva, i As Integer
        ColumnaActual = Grilla.CurrentCell.ColumnNumber
        ' VB evaluates And before Or, so unless Tecla is Keys.Enter, any UltimaColumna is
        ' replaced by the last column. With Enter it is only clamped. With CantColTotal 5,
        ' UltimaColumna 2 stays 2 on Enter and becomes 4 for any other key.
        If UltimaColumna > CantColTotal - 1 Or UltimaColumna < CantColTotal And Not Tecla = Keys.Enter Then
            UltimaColumna = CantColTotal - 1
        End If
        If Tecla = Keys.Enter And ColumnaActual > UltimaColumna Then
            ColumnaActual = UltimaColumna
        End If
        ColumnaNueva = ColumnaActual
        ' The loop checks every column except the current one. With columns 0 and 2 editable, five
        ' columns and the cell in column 2, it tries 3, 4 and then 0. It stops at 0, which is at
        ' or before 2, so the cell goes to column 0 of the next row.
        For i = 1 To UltimaColumna
            If Not Grilla.TableStyles(0).GridColumnStyles((ColumnaActual + i) Mod (UltimaColumna + 1)).ReadOnly Then
                ColumnaNueva = (ColumnaActual + i) Mod (UltimaColumna + 1)
                Exit For
            End If

        Next
        ' If no column is editable, ColumnaNueva stays equal to ColumnaActual and this branch is
        ' taken as well.
        If ColumnaNueva <= ColumnaActual Then
            If AgregarFila = False And Grilla.CurrentRowIndex + 1 >= TotalFilas Then
                ' On the last row, any key except Right moves focus to the next tab stop on the
                ' form, wrapping around; Right keeps the same row and goes to the wrapped column.
                If Not Tecla = Keys.Right Then
                    If IsNothing(Formulario) Then
                        Grilla.SelectNextControl(Grilla, True, True, True, True)
                    Else
                        Formulario.SelectNextControl(Grilla, True, True, True, True)
                    End If
                Else
                    Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex, ColumnaNueva)
                End If
            Else
                ' With AgregarFila True, this can point past the last row, where the grid's
                ' new-row line is.
                Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex + 1, ColumnaNueva)
            End If
        Else
            Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex, ColumnaNueva)
        End If
    End Sub
    ''' <summary>
    ''' Searches backwards, with wrapping, over all columns for an editable one. Formulario is not
    ''' used.
    ''' </summary>
    Sub ColumnaAnterior(ByVal Formulario As Form, ByVal Grilla As DataGrid)

        Dim ColumnaActual, ColumnaNueva, i, TotalColumnas As Integer
        ColumnaActual = Grilla.CurrentCell.ColumnNumber
        ColumnaNueva = ColumnaActual
        TotalColumnas = CantColTotal

        For i = 1 To TotalColumnas - 1
            ColumnaNueva = (ColumnaActual - i) Mod TotalColumnas
            ' In VB, Mod keeps the sign of the dividend, so a negative result is shifted into the
            ' range 0 to TotalColumnas - 1. From column 0 with five columns, i = 1 gives -1, which
            ' becomes 4.
            If ColumnaNueva < 0 Then ColumnaNueva += TotalColumnas
            If Not Grilla.TableStyles(0).GridColumnStyles(ColumnaNueva).ReadOnly Then
                Exit For
            End If
        Next
        ' If none is editable, ColumnaNueva keeps the current column, and the row change below
        ' still happens.
        If i = TotalColumnas Then ColumnaNueva = ColumnaActual
        ' Wrapping back to a column at or after the current one means going up a row; on row 0
        ' only the column changes.
        If ColumnaNueva >= ColumnaActual Then
            If Grilla.CurrentRowIndex = 0 Then
                Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex, ColumnaNueva)
            Else
                Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex - 1, ColumnaNueva)
            End If
        Else
            Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex, ColumnaNueva)
        End If
    End Sub
    ''' <summary>
    ''' Moves down one row in the same column. On the last row it either jumps to row 0 in the next
    ''' editable column, or leaves the grid when the cell is already at or past UltimaColumna or no
    ''' editable column follows.
    ''' </summary>
    Sub FilaSiguiente(ByVal Formulario As Form, ByVal Grilla As DataGrid, ByVal TotalFilas As Integer,
           Optional ByVal UltimaColumna As Integer = 32767,
           Optional ByVal Tecla As Integer = -1)

        Dim ColumnaActual, ColumnaNueva, i As Integer
        ' An empty grid is left untouched.
        If TotalFilas < 1 Then Exit Sub
        ColumnaActual = Grilla.CurrentCell.ColumnNumber
        If UltimaColumna > CantColTotal - 1 Or UltimaColumna < CantColTotal And Not Tecla = Keys.Enter Then
            UltimaColumna = CantColTotal - 1
        End If
        If Tecla = Keys.Enter And ColumnaActual > UltimaColumna Then
            ColumnaActual = UltimaColumna
        End If
        If Grilla.CurrentRowIndex < TotalFilas - 1 Then
            ' The move down keeps the grid's own column, not the ColumnaActual clamped for Enter.
            Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex + 1, Grilla.CurrentCell.ColumnNumber)
        Else
            ColumnaNueva = ColumnaActual

            If ColumnaActual >= UltimaColumna Then
                If IsNothing(Formulario) Then
                    Grilla.SelectNextControl(Grilla, True, True, True, True)
                Else
                    Formulario.SelectNextControl(Grilla, True, True, True, True)
                End If
            Else
                For i = 1 To UltimaColumna
                    If Not Grilla.TableStyles(0).GridColumnStyles((ColumnaActual + i) Mod (UltimaColumna + 1)).ReadOnly Then
                        ColumnaNueva = (ColumnaActual + i) Mod (UltimaColumna + 1)
                        Exit For
                    End If
                Next
                If ColumnaNueva <= ColumnaActual Then
                    If IsNothing(Formulario) Then
                        Grilla.SelectNextControl(Grilla, True, True, True, True)
                    Else
                        Formulario.SelectNextControl(Grilla, True, True, True, True)
                    End If
                Else
                    ' Going back to row 0 in a later column reads the grid column by column, one
                    ' full column at a time.
                    Grilla.CurrentCell = New DataGridCell(0, ColumnaNueva)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves up one row in the same column. On row 0 it goes to the last row in the column to the
    ''' left, without checking whether that column is editable; in row 0, column 0 it does nothing.
    ''' </summary>
    Sub FilaAnterior(ByVal Formulario As Form, ByVal Grilla As DataGrid, ByVal TotalFilas As Integer,
        Optional ByVal UltimaColumna As Integer = 32767,
        Optional ByVal Tecla As Integer = -1)
        Dim ColumnaActual, ColumnaNueva As Integer
        If TotalFilas < 1 Then Exit Sub
        ColumnaActual = Grilla.CurrentCell.ColumnNumber
        If UltimaColumna > CantColTotal - 1 Or UltimaColumna < CantColTotal And Not Tecla = Keys.Enter Then
            UltimaColumna = CantColTotal - 1
        End If
        If Tecla = Keys.Enter And ColumnaActual > UltimaColumna Then
            ColumnaActual = UltimaColumna
        End If
        If Grilla.CurrentRowIndex > 0 Then
            Grilla.CurrentCell = New DataGridCell(Grilla.CurrentRowIndex - 1, Grilla.CurrentCell.ColumnNumber)
        Else
            ColumnaNueva = ColumnaActual
            If ColumnaActual > 0 Then
                ColumnaNueva -= 1
                Grilla.CurrentCell = New DataGridCell(TotalFilas - 1, ColumnaNueva)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns the DataRow behind the grid's current position through the binding manager for its
    ''' DataSource and DataMember.
    ''' </summary>
    Function FilaActual(ByVal Grilla As DataGrid) As DataRow
        Try
            Dim CurrencyMgr As BindingManagerBase
            CurrencyMgr = Grilla.BindingContext(Grilla.DataSource, Grilla.DataMember)
            ' Any failure, for example no current item or an item that is not a DataRowView, is
            ' caught and returns Nothing, so callers must check for Nothing.
            Return CType(CurrencyMgr.Current, DataRowView).Row
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
