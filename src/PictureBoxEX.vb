Imports System.Security.Permissions

Public Class PictureBoxEX
    Inherits System.Windows.Forms.PictureBox

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Slider.appclosing = False Then

            Dim ia As New Imaging.ImageAttributes
            ' Pixels of exactly RGB 255,0,255 are skipped, so the background painted in
            ' OnPaintBackground shows through them.
            ia.SetColorKey(Color.FromArgb(255, 0, 255), Color.FromArgb(255, 0, 255))
            e.Graphics.DrawImage(Me.Image, Me.ClientRectangle, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, ia)

            ia.Dispose()
        End If
    End Sub


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Slider.appclosing = False Then
            ' The control's offset inside SliderBG picks the matching part of the background, so
            ' the control blends with what lies behind it.
            Using crop As Bitmap = saveimage(Me.Width, Me.Height, Me.Left - Slider.SliderBG.Left, Me.Top - Slider.SliderBG.Top)
                e.Graphics.DrawImage(crop, 0, 0)
            End Using
        End If
    End Sub

    Public Function saveimage(ByVal width As Integer, ByVal height As Integer, ByVal locationx As Integer, ByVal locationy As Integer) As Bitmap

        Dim ia As New Imaging.ImageAttributes

        Dim im1 As Bitmap = Slider.sbgimg

        ' The background is scaled to half size first, e.g. 480x640 becomes 240x320, so crop
        ' offsets are read in that half-size space.
        Dim im As New Bitmap(CInt(0.5F * im1.Width), CInt(0.5F * im1.Height))

        Dim temp As Graphics

        temp = Graphics.FromImage(im)

        temp.DrawImage(im1, New Rectangle(0, 0, im.Width, im.Height), 0, 0, im1.Width, im1.Height, GraphicsUnit.Pixel, ia)


        Dim im2 As Bitmap
        im2 = New Bitmap(width, height)
        Dim g As Graphics
        g = Graphics.FromImage(im2)
        ' Copies a width-by-height region starting at locationx, locationy, one to one with no
        ' scaling.
        g.DrawImage(im, New Rectangle(0, 0, im2.Width, im2.Height), locationx, locationy, im2.Width, im2.Height, GraphicsUnit.Pixel, ia)
        g.Dispose()
        temp.Dispose()
        im.Dispose()
        ia.Dispose()
        Return im2
    End Function

End Class
