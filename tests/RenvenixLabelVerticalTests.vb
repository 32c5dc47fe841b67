''' <summary>
''' Checks that RenvenixLabelVertical paints its text vertically. It measures the box around the
''' pixels that differ from the background: the vertical label's box must be more than twice as tall
''' as wide, and a plain Label's must be the other way round.
''' </summary>
Public Class RenvenixLabelVerticalTests
    ''' <summary>The width and height of what a label paints of its Text.</summary>
    Private Function Trazo(ByVal Etiqueta As Label) As Size
        Etiqueta.SetBounds(0, 0, 120, 120)
        Etiqueta.Text = "Clientes del mes"
        Dim Imagen As New Bitmap(120, 120)
        Etiqueta.DrawToBitmap(Imagen, New Rectangle(0, 0, 120, 120))
        ' The bottom-right pixel is taken as the background. The returned size is the
        ' max-minus-min extent of all pixels that differ from it.
        Dim Fondo = Imagen.GetPixel(119, 119)
        Dim Puntos = From x In Enumerable.Range(0, 120) From y In Enumerable.Range(0, 120) Where Imagen.GetPixel(x, y) <> Fondo Select New Point(x, y)
        Return New Size(Puntos.Max(Function(p) p.X) - Puntos.Min(Function(p) p.X), Puntos.Max(Function(p) p.Y) - Puntos.Min(Function(p) p.Y))
    End Function

    <Fact>
    Public Sub DibujaElTextoEnVertical()
        Dim Vertical = Trazo(New MinoLix.MinoLixControl.RenvenixLabelVertical)
        Assert.True(Vertical.Height > 2 * Vertical.Width, Vertical.ToString)
        Dim Horizontal = Trazo(New Label)
        Assert.True(Horizontal.Width > 2 * Horizontal.Height, Horizontal.ToString)
    End Sub
End Class
