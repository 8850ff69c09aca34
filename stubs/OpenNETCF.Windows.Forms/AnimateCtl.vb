' Stand-in for the AnimateCtl control of OpenNETCF.Windows.Forms, which no registry serves: only
' the members that Slider uses. Image is a strip of FrameWidth x FrameHeight frames laid left to
' right (DrawDirection.Horizontal, the one direction Slider uses); the control shows one frame at
' a time and the next one every DelayInterval ms, for LoopCount passes (-1: forever).
Public Enum DrawDirection
    Horizontal
End Enum

Public Class AnimateCtl
    Inherits ContainerControl

    Private WithEvents frameTimer As New Timer()
    Private _image As Image
    Private frame As Integer
    Private passes As Integer

    Public Property FrameWidth As Integer
    Public Property FrameHeight As Integer
    Public Property LoopCount As Integer
    Public Property AutoStartAnimation As Boolean
    Public Property DrawDirection As DrawDirection

    Public Property DelayInterval As Integer
        Get
            Return frameTimer.Interval
        End Get
        Set(ByVal value As Integer)
            frameTimer.Interval = value
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
            If AutoStartAnimation Then StartAnimation()
            Invalidate()
        End Set
    End Property

    Public Sub StartAnimation()
        frame = 0
        passes = 0
        frameTimer.Start()
    End Sub

    Public Sub StopAnimation()
        frameTimer.Stop()
    End Sub

    Private Sub frameTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles frameTimer.Tick
        frame += 1
        If frame >= _image.Width \ FrameWidth Then
            frame = 0
            passes += 1
            If passes = LoopCount Then StopAnimation()
        End If
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If _image Is Nothing Then Return
        Dim source As New Rectangle(frame * FrameWidth, 0, FrameWidth, FrameHeight)
        e.Graphics.DrawImage(_image, ClientRectangle, source, GraphicsUnit.Pixel)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then frameTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
