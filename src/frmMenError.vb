''' <summary>
''' Toggles the form between a height of 205 and 485, storing the state in cmdInf2.Tag as "0" or
''' "1"; Load sets "0" first, so the form always opens at 205.
''' </summary>
Public Class frmMenError

    Private Sub cmdInf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInf2.Click
        If cmdInf2.Tag = "0" Then
            cmdInf2.Tag = "1"
        Else
            cmdInf2.Tag = "0"
        End If
        ' Applies the new Tag so that the height and the button's label match the state just
        ' flipped.
        Call MuestroInf2()
    End Sub

    Private Sub frmMenError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdInf2.Tag = "0"
        Call MuestroInf2()
    End Sub

    Private Sub MuestroInf2()
        If cmdInf2.Tag = "0" Then
            cmdInf2.Text = "<<"
            Me.Height = 205 ' The starting, collapsed height, while the button shows "<<".
        Else
            Me.Height = 485
            cmdInf2.Text = ">>"
        End If
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

End Class
