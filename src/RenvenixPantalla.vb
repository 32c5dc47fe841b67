''' <summary>
''' Screen services for the report runner: the wait cursor, the report viewer form and the error
''' dialog, inside RenvenixMdiPrincipal when the calling program has set it.
''' </summary>
Public Class RenvenixPantalla

    WriteOnly Property CursorMdi() As Cursor
        Set(ByVal Valor As Cursor)
            If IsNothing(RenvenixMdiPrincipal) Then
                Cursor.Current = Valor
            Else
                RenvenixMdiPrincipal.Cursor = Valor
            End If
        End Set
    End Property

    Sub AbrirFormCrystal(ByVal rpt As Object, ByVal Titulo As String)
        Dim Formulario As New frmReporte
        Formulario.crReporte.ReportSource = rpt
        If Titulo <> "" Then
            Formulario.Text = Titulo
        End If
        If Not IsNothing(RenvenixMdiPrincipal) Then
            Formulario.MdiParent = RenvenixMdiPrincipal
        End If
        Formulario.Show()
    End Sub

    Sub MensajeError(ByVal ex As Exception, ByVal Texto As String)
        Dim Formulario As New frmMenError
        Formulario.txtInf.Text = Texto
        Formulario.txtInf1.Text = ex.Message
        Formulario.txtInf2.Text = ex.ToString
        Formulario.ShowDialog()
        Formulario.Dispose()
    End Sub

End Class
