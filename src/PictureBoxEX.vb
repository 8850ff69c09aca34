' Draws a picture box whose image treats magenta as transparent and whose background is cut from a
' half-scale copy of the slider background image, so the control blends with what lies behind it.
' Both paint steps do nothing while Slider.appclosing is True.
Imports System.Security.Permissions

Public Class PictureBoxEX
    Inherits System.Windows.Forms.PictureBox

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Slider.appclosing = False Then

            Dim ia As New Imaging.ImageAttributes
            ' The low and high keys are the same, so only pure magenta (255,0,255) pixels are left
            ' undrawn, and the image is stretched to fill the client area.
            ia.SetColorKey(Color.FromArgb(255, 0, 255), Color.FromArgb(255, 0, 255))
            e.Graphics.DrawImage(Me.Image, Me.ClientRectangle, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, ia)

            ia.Dispose()
        End If
    End Sub


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Slider.appclosing = False Then
            ' Offsets are relative to SliderBG; for example, Left 40 with SliderBG.Left 10 reads
            ' from x 30 of the half-size image.
            Using crop As Bitmap = cropbackground(Me.Width, Me.Height, Me.Left - Slider.SliderBG.Left, Me.Top - Slider.SliderBG.Top)
                e.Graphics.DrawImage(crop, 0, 0)
            End Using
        End If
    End Sub

    Public Function cropbackground(ByVal width As Integer, ByVal height As Integer, ByVal locationx As Integer, ByVal locationy As Integer) As Bitmap

        Dim ia As New Imaging.ImageAttributes

        Dim source As Bitmap = Slider.sbgimg

        Dim halfsize As New Bitmap(CInt(0.5F * source.Width), CInt(0.5F * source.Height))

        Dim halfsizegraphics As Graphics

        halfsizegraphics = Graphics.FromImage(halfsize)

        halfsizegraphics.DrawImage(source, New Rectangle(0, 0, halfsize.Width, halfsize.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, ia)


        Dim crop As Bitmap
        crop = New Bitmap(width, height)
        Dim cropgraphics As Graphics
        cropgraphics = Graphics.FromImage(crop)
        cropgraphics.DrawImage(halfsize, New Rectangle(0, 0, crop.Width, crop.Height), locationx, locationy, crop.Width, crop.Height, GraphicsUnit.Pixel, ia)
        cropgraphics.Dispose()
        halfsizegraphics.Dispose()
        halfsize.Dispose()
        ia.Dispose()
        Return crop
    End Function

End Class
