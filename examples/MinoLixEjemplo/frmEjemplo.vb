''' <summary>
''' A calling program's part: a grid set up with RenvenixGrilla, its title in a vertical label, and
''' the sample report run through RenvenixCrystal on the grid's data.
''' </summary>
Public Class frmEjemplo
    Inherits Form
    ''' <summary>
    ''' Icono holds 0 or 1, one index for each of the two placeholder images added below. A value
    ''' outside 0..1 would make the icon column draw its NullText instead of an image.
    ''' </summary>
    Private ReadOnly grdClientes As New DataGrid With {.Name = "grdClientes", .Dock = DockStyle.Fill}
    Private ReadOnly Grilla As New RenvenixGrilla
    Private ReadOnly Tabla As New DataTable("Clientes")

    Public Sub New()
        Text = "Ejemplo de MinoLix"
        Size = New Size(560, 320)
        Tabla.Columns.Add("Codigo", GetType(Integer))
        Tabla.Columns.Add("Nombre", GetType(String))
        Tabla.Columns.Add("Zona", GetType(String))
        Tabla.Columns.Add("Activo", GetType(Boolean))
        Tabla.Columns.Add("Icono", GetType(Integer))
        Tabla.Rows.Add(1, "Ana", "Norte", True, 0)
        Tabla.Rows.Add(2, "Beto", "Sur", False, 1)
        Tabla.Rows.Add(3, "Carla", "Norte", True, 0)

        ' Blank placeholder icons, one colour each.
        Grilla.ImageList = New ImageList
        For Each Color In {Drawing.Color.SteelBlue, Drawing.Color.IndianRed}
            Dim Icono As New Bitmap(16, 16)
            Graphics.FromImage(Icono).Clear(Color)
            Grilla.ImageList.Images.Add(Icono)
        Next
        Grilla.InicioSeteo("", grdClientes, , True)
        Grilla.AgregoColumna("Nombre", , , 150, , , False, 30)
        Grilla.AgregoColumna("Codigo", "Código", , 60, "0000", HorizontalAlignment.Right)
        Grilla.AgregoColumBool("Activo", , , 50, , False)
        Grilla.AgregoColumnaIcon("Icono", "", , 40)
        Grilla.FinSeteo("Clientes", grdClientes, "Clientes", Tabla)

        Dim Botones As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36}
        For Each Accion In {RenvenixCrystal.OPCION_INFORME.cVistaPreliminar, RenvenixCrystal.OPCION_INFORME.cImprimir, RenvenixCrystal.OPCION_INFORME.cPdf}
            ' The caption is picked by indexing with the enum's numeric value. The three actions
            ' must therefore be 0, 1 and 2, in this order, for each button to get its own caption
            ' and for none to index past the array.
            Dim Boton As New Button With {.Text = {"Vista previa", "Imprimir", "PDF"}(Accion), .Tag = Accion}
            ' Reporte reads the action back from sender.Tag, so one handler serves all three
            ' buttons.
            AddHandler Boton.Click, AddressOf Reporte
            Botones.Controls.Add(Boton)
        Next
        ' The grid is added first, so it is laid out last. With Fill, that gives it the space the
        ' left label and the bottom button panel leave.
        Controls.Add(grdClientes)
        Controls.Add(New MinoLixControl.RenvenixLabelVertical With {.Text = "Clientes", .Dock = DockStyle.Left, .Width = 24})
        Controls.Add(Botones)
    End Sub

    ' Enter moves to the next editable cell, on to the next row after the last.
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Enter is intercepted only while focus is inside the grid; anywhere else it keeps the
        ' form's normal handling.
        If keyData = Keys.Enter AndAlso grdClientes.ContainsFocus Then
            Grilla.ColumnaSiguiente(Me, grdClientes, Tabla.Rows.Count, , False, Keys.Enter)
            ' Returning True consumes the key, so the grid does not also act on Enter after the
            ' move.
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Reporte(ByVal sender As Object, ByVal e As EventArgs)
        Dim Informe As New RenvenixCrystal
        Dim Datos As New DataSet
        ' A DataTable can belong to only one DataSet. Adding Tabla itself would fail on the second
        ' click, when it already belongs to the first click's DataSet, so each report gets a fresh
        ' copy.
        Datos.Tables.Add(Tabla.Copy)
        Informe.Conexion("localhost", "Ventas", "usuario", "", Application.StartupPath & "/")
        Informe.Parametro("Empresa", "MinoLix", VariantType.String)
        Informe.Datos = Datos
        Informe.Imprimir("Clientes.xml", sender.Tag, "Clientes", Application.StartupPath & "/Clientes.pdf")
    End Sub

End Class

Module Programa
    Sub Main()
        ' Application.Run shows the form and stays in its message loop until the form closes.
        Application.Run(New frmEjemplo)
    End Sub
End Module
