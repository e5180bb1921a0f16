''' <summary>
''' Image helpers for the tray program. Friend, so that it never hides System.Drawing.Image
''' outside this assembly.
''' </summary>
Friend NotInheritable Class Image

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new image of the given size drawn from img, or Nothing when img is Nothing.
    ''' </summary>
    Friend Shared Function Resize(ByVal img As System.Drawing.Image, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Image
        If img Is Nothing Then Return Nothing
        If width <= 0 OrElse height <= 0 Then Return Nothing

        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.Clear(Color.Transparent)
            g.DrawImage(img, New Rectangle(0, 0, width, height))
        End Using
        Return bmp
    End Function

End Class
