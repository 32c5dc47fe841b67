''' <summary>
''' Opens maximized; the docked viewer fills it, so no resize code is needed.
''' </summary>
Public Class frmReporte
    Private Sub frmReporte_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
    End Sub
End Class
