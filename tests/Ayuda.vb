<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>What the tests share: sample data, and running a report while watching for the error dialog.</summary>
Module Ayuda

    Function Clientes() As DataTable
        Dim Tabla As New DataTable("Clientes")
        Tabla.Columns.Add("Codigo", GetType(Integer))
        Tabla.Columns.Add("Nombre", GetType(String))
        Tabla.Columns.Add("Zona", GetType(String))
        Tabla.Columns.Add("Activo", GetType(Boolean))
        Tabla.Columns.Add("Icono", GetType(Integer))
        Tabla.Rows.Add(1, "Ana", "Norte", True, 0)
        Tabla.Rows.Add(2, "Beto", "Sur", False, 1)
        Tabla.Rows.Add(3, "Carla", "Norte", True, 7)
        Return Tabla
    End Function

    ''' <summary>Runs Imprimir; when frmMenError opens, hands it to Leer, then presses Salir. Returns
    ''' the message the dialog showed, or Nothing when none opened.</summary>
    Function Ejecutar(ByVal Reporte As MinoLix.RenvenixCrystal, ByVal Accion As MinoLix.RenvenixCrystal.OPCION_INFORME,
                      Optional ByVal Titulo As String = "", Optional ByVal Pdf As String = "", Optional ByVal Leer As Action(Of Form) = Nothing,
                      Optional ByVal Informe As String = "Clientes.xml") As String
        Dim Mensaje As String = Nothing
        ' A Windows Forms timer ticks on this thread while a modal dialog pumps messages. That
        ' lets it reach frmMenError while Imprimir is still blocked showing it.
        Dim Reloj As New Timer With {.Interval = 50}
        AddHandler Reloj.Tick,
            Sub()
                For Each Dialogo As Form In Application.OpenForms
                    If Dialogo.Name = "frmMenError" AndAlso Dialogo.Visible Then
                        Reloj.Stop()
                        ' The message is read before Leer runs, so whatever Leer clicks or changes
                        ' cannot alter the returned text.
                        Mensaje = Dialogo.Controls("txtInf1").Text
                        If Leer IsNot Nothing Then Leer(Dialogo)
                        CType(Dialogo.Controls("cmdSalir"), Button).PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        Reloj.Start()
        Reporte.Imprimir(Informe, Accion, Titulo, Pdf)
        ' When no dialog opened, the timer is still running. Disposing it stops it, so it cannot
        ' fire during a later test.
        Reloj.Dispose()
        Return Mensaje
    End Function

    Function TextoPdf(ByVal Archivo As String) As String
        ' With "-" as the output name, pdftotext writes the text to standard output. It is read to
        ' the end before WaitForExit, so a full pipe cannot stall the child process.
        Dim Proceso = Process.Start(New ProcessStartInfo("pdftotext", Archivo & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Texto = Proceso.StandardOutput.ReadToEnd()
        Proceso.WaitForExit()
        Return Texto
    End Function

End Module
