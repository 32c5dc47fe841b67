''' <summary>
''' Tests run reports through RenvenixCrystal and check what the report engine renders: the PDF text
''' read back by pdftotext, the viewer's text, a print job's attributes, or the message of the error
''' dialog that Ayuda.Ejecutar catches. xUnit builds a new instance for each test, so every
''' constructor deletes the shared temporary PDF and sets the connection again. Several tests run
''' twice on one instance to show that queued settings are cleared after each run, whether it
''' succeeds or fails. The assembly disables parallel runs, since the tests share that file path,
''' RenvenixMdiPrincipal and the open forms. The printing test needs a printer named PDF that writes
''' into the user's PDF folder, plus the ipptool command.
''' </summary>
Public Class RenvenixCrystalTests
    Private ReadOnly Reporte As New MinoLix.RenvenixCrystal
    Private ReadOnly Pdf As String = IO.Path.Combine(IO.Path.GetTempPath(), "MinoLix-prueba.pdf")

    Public Sub New()
        ' File.Delete does not throw when the file is missing. It also ensures a PDF left by an
        ' earlier test cannot make SinArchivoElPdfNoSeEscribe pass or fail.
        IO.File.Delete(Pdf)
        ' Trimming, then appending, leaves exactly one trailing slash: "/app/bin/" becomes
        ' "/app/bin", then "/app/bin/" again.
        Reporte.Conexion("SRV", "Ventas", "sa", "clave", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/")
    End Sub

    Private Sub DatosClientes()
        Dim Datos As New DataSet
        Datos.Tables.Add(Clientes())
        Reporte.Datos = Datos
    End Sub

    <Fact>
    Public Sub CadaAjusteEncoladoLlegaAlPdfYSeBorraParaLaProximaVez()
        DatosClientes()
        ' The expected line "Temporal.dbo.Zonas on TMP as usrtmp" shows the subreport's table
        ' located in the temporary database and server, with user usrtmp, instead of Ventas on SRV
        ' as sa.
        Reporte.ConexionTemp("TMP", "Temporal", "usrtmp", "x")
        Reporte.ConexionTempAgregarSubRep("Zonas")
        Reporte.Parametro("Empresa", "ACME", VariantType.String)
        Reporte.ParametroSubReporte("Zonas", "Region", "Sur", VariantType.String)
        Reporte.OcultarCampo("Codigo1")
        ' The expected "Nombre1 [100,0 3000x200]" shows 100 applied as the left position and 3000
        ' as the width.
        Reporte.DatoCampo("Nombre1", 3000, , 100)
        Reporte.DatoFuente("Nombre1", 12, FontStyle.Bold)
        Reporte.OcultarSeccion("Section2")
        Reporte.OcultarSeccPie("Section5")
        Reporte.DatosSeccion("Section3", 500)
        Reporte.OrdenCampo("Clientes", "Nombre", CrystalDecisions.Shared.SortDirection.DescendingOrder)
        Reporte.GrupoCampo("0", "Clientes", "Codigo")
        Reporte.FormulaTexto("Pie", "Total")
        Reporte.Filtro = "{Clientes.Zona} = 'Norte'"
        Reporte.FiltroSubRep("Zonas", "{Zonas.Zona} <> ''")
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cPdf, , Pdf))

        Dim Texto = TextoPdf(Pdf)
        ' The Zona sort, marked GroupbyField, is the report's own and is listed first. The Nombre
        ' sort is the one OrdenCampo queued.
        For Each Linea In {"Table Clientes: 3 rows of DataTable Clientes", "Parameter Empresa = ACME", "Selection: {Clientes.Zona} = 'Norte'",
                           "Formula Pie: Total", "Sort {Clientes.Zona} AscendingOrder GroupbyField", "Sort {Clientes.Nombre} DescendingOrder RecordSortField",
                           "Group 0: {Clientes.Codigo}", "Section Section3, height 500", "Nombre1 [100,0 3000x200] Times New Roman 12 Bold",
                           "Ana", "Carla", "Table Zonas: Temporal.dbo.Zonas on TMP as usrtmp", "Parameter Region = Sur", "Selection: {Zonas.Zona} <> ''"}
            Assert.Contains(Linea, Texto)
        Next
        For Each Oculto In {"Codigo1", "Section2", "Section5"}
            Assert.DoesNotContain(Oculto, Texto)
        Next

        ' Nothing queued carries over: only the connection and the report path stay.
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cPdf, , Pdf))
        Texto = TextoPdf(Pdf)
        ' pdftotext puts an empty parameter value as nothing between "=" and the line feed.
        ' "Empresa =" followed directly by "Selection:" therefore proves both the parameter and
        ' the filter are empty again. Codigo1, Section2 and Section3's loaded height 300 reappear.
        For Each Linea In {"Table Clientes: Ventas.dbo.Clientes on SRV as sa", "Parameter Empresa =" & vbLf & "Selection:", "Codigo1", "Section2",
                           "Section Section3, height 300", "Table Zonas: Ventas.dbo.Zonas on SRV as sa", "Parameter Region =" & vbLf & "Selection:"}
            Assert.Contains(Linea, Texto)
        Next
    End Sub

    <Fact>
    Public Sub SinArchivoElPdfNoSeEscribe()
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cPdf))
        ' With no file name, the PDF run shows no error and writes nothing.
        Assert.False(IO.File.Exists(Pdf))
    End Sub

    <Fact>
    Public Sub LaVistaPreliminarAbreFrmReporteMaximizadoConElTitulo()
        Dim Principal As New Form With {.IsMdiContainer = True}
        Principal.Show()
        ' RenvenixMdiPrincipal is reset right after the run, so later tests do not open their
        ' forms inside this container.
        MinoLix.RenvenixMdiPrincipal = Principal
        DatosClientes()
        Reporte.Parametro("Empresa", New String("x"c, 300), VariantType.String)
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cVistaPreliminar, "Clientes del mes"))
        MinoLix.RenvenixMdiPrincipal = Nothing
        Dim Vista = Principal.ActiveMdiChild
        Assert.Equal("frmReporte", Vista.Name)
        Assert.Equal("Clientes del mes", Vista.Text)
        Assert.Equal(FormWindowState.Maximized, Vista.WindowState)
        Assert.Contains("Listado de clientes", Vista.Controls("crReporte").Text)
        Assert.Contains("Beto", Vista.Controls("crReporte").Text)
        ' Longer texts are cut to 254 characters.
        Assert.Contains("Parameter Empresa = " & New String("x"c, 254) & vbCrLf, Vista.Controls("crReporte").Text)
        ' The wait cursor set on the MDI form during the run is back to the default afterwards.
        Assert.Same(Cursors.Default, Principal.Cursor)
        ' The viewer keeps its report open until the form closes.
        Dim Documento = CType(Vista.Controls("crReporte"), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource
        Assert.True(Documento.IsLoaded)
        ' Closing the viewer form releases its report, so IsLoaded turns False.
        Vista.Close()
        Assert.False(Documento.IsLoaded)
        Principal.Close()
    End Sub

    <Fact>
    Public Sub ImprimeEnLaImpresoraPedida()
        Dim Carpeta = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' cups-pdf writes each job into this folder. Counting its files first tells the new one
        ' apart.
        Dim Antes = If(IO.Directory.Exists(Carpeta), IO.Directory.GetFiles(Carpeta).Length, 0)
        DatosClientes()
        Reporte.NombreImpresora = "PDF"
        Reporte.Copias = 2
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cImprimir))
        Dim Limite = Now.AddSeconds(30)
        ' Printing is asynchronous, so the folder is polled every 200 ms for up to 30 seconds.
        Do While Now < Limite AndAlso Not (IO.Directory.Exists(Carpeta) AndAlso IO.Directory.GetFiles(Carpeta).Length > Antes)
            Threading.Thread.Sleep(200)
        Loop
        ' cups-pdf names its file after the job, whose copies CUPS reports.
        Dim Trabajo = Text.RegularExpressions.Regex.Match(IO.Directory.GetFiles(Carpeta).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Last(), "job_(\d+)").Groups(1).Value
        Dim Ipp = Process.Start(New ProcessStartInfo("ipptool", "-tv ipp://localhost/jobs/" & Trabajo & " get-job-attributes.test") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Contains("copies (integer) = 2", Ipp.StandardOutput.ReadToEnd())
    End Sub

    <Fact>
    Public Sub UnErrorSeMuestraEnFrmMenErrorYVaciaLaCola()
        Dim Leido As New List(Of String)
        Reporte.Parametro("Empresa", "ACME", VariantType.String)
        ' No report object is named NoExiste. The name lookup throws an ArgumentException that
        ' carries the name, which the dialog then shows.
        Reporte.OcultarCampo("NoExiste")
        Dim Mensaje = Ejecutar(Reporte, OPCION_INFORME.cPdf, , Pdf,
            Sub(Dialogo)
                Dim Boton = CType(Dialogo.Controls("cmdInf2"), Button)
                Leido.Add(Dialogo.Controls("txtInf").Text)
                Leido.Add(Dialogo.Controls("txtInf2").Text)
                ' Each click on cmdInf2 toggles the detail: "<<" at height 205 becomes ">>" at
                ' 485, then back to "<<" at 205.
                Leido.Add(Boton.Text & Dialogo.Height)
                Boton.PerformClick()
                Leido.Add(Boton.Text & Dialogo.Height)
                Boton.PerformClick()
                Leido.Add(Boton.Text & Dialogo.Height)
                ' The wait cursor is still current while the dialog is up, so the cursor is reset
                ' only after the dialog closes.
                Leido.Add(Cursor.Current Is Cursors.WaitCursor)
            End Sub)
        Assert.Contains("NoExiste", Mensaje)
        Assert.Equal("Error al ejecutar reporte", Leido(0))
        Assert.Contains("System.ArgumentException", Leido(1))
        Assert.Equal({"<<205", ">>485", "<<205", "True"}, Leido.Skip(2))
        ' Pressing Salir closed the dialog, so no frmMenError is left open.
        Assert.Empty(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "frmMenError"))

        ' A missing report file fails on loading, and the dialog shows the file-not-found message.
        Assert.Contains("Could not find file", Ejecutar(Reporte, OPCION_INFORME.cPdf, , Pdf, Informe:="NoExiste.xml"))
        Reporte.OcultarSubRep("Subreport1")
        Assert.Null(Ejecutar(Reporte, OPCION_INFORME.cPdf, , Pdf))
        Dim Texto = TextoPdf(Pdf)
        ' The Empresa value queued before the failed run did not carry over: the queue was emptied
        ' by the error. The hidden subreport leaves no Zonas line at all.
        Assert.Contains("Parameter Empresa =" & vbLf & "Selection:", Texto)
        Assert.DoesNotContain("Zonas", Texto)
    End Sub
End Class
