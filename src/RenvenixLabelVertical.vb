Namespace MinoLixControl

    ''' <summary>
    ''' A Label whose Text is drawn vertically, top to bottom, as the title of the active window.
    ''' </summary>
    Public Class RenvenixLabelVertical
        Inherits Label

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim Pincel As New SolidBrush(ForeColor)
            e.Graphics.TranslateTransform(Width, 0)
            e.Graphics.RotateTransform(90)
            e.Graphics.DrawString(Text, Font, Pincel, 0, 0)
            Pincel.Dispose()
        End Sub

    End Class

End Namespace
