''' <summary>
''' Opens maximized; the docked viewer fills it, so no resize code is needed.
''' </summary>
Public Class frmReporte
    Private Sub frmReporte_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closes the report that RenvenixPantalla.AbrirFormCrystal handed to the viewer.
        If TypeOf crReporte.ReportSource Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then crReporte.ReportSource.Close()
    End Sub
End Class
