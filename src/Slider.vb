' Shows a full-screen lock screen on a Windows CE device. Slider_Load hides the system taskbar,
' fills the screen, loads images from a GFX folder next to the executable and starts the Clock
' timer, whose updatestatus refreshes the time, date, carrier, signal and battery display.
' Dragging the arrow handle to the right end of the track restores the taskbar, disposes the
' controls and exits; releasing it early lets the SlideBack timer slide it home. OnPaint
' composites the background images off-screen and then makes TopLock and MidBar repaint their text
' on top. The appclosing flag, set by disposeall, stops every paint handler once shutdown has
' begun.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Public Class Slider

    ' API to set the applications position on screen
    <DllImport("coredll.dll")> _
    Private Shared Function SetWindowPos( _
        ByVal hwnd As IntPtr, ByVal hwnd2 As Integer, ByVal x As Integer, _
        ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
        ByVal uFlags As Integer) As Boolean
    End Function

    ' API to find the taskbar
    <DllImport("coredll.dll")> _
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    ' API to get current capture
    <DllImport("coredll.dll")> _
    Private Shared Function GetCapture() As IntPtr
    End Function

    ' API to show a hidden window
    <DllImport("coredll.dll")> _
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal visible As Integer) As IntPtr
    End Function

    ' API to enable a window
    <DllImport("coredll.dll")> _
    Private Shared Function EnableWindow(ByVal hwnd As IntPtr, ByVal enabled As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Set only by disposeall; each paint handler returns at once when it is True, so nothing draws
    ''' with controls that are being disposed.
    ''' </summary>
    Public appclosing As Boolean = False
    ''' <summary>
    ''' Created in code rather than by the designer; the constructor sets its bounds and attaches
    ''' its mouse handlers with AddHandler.
    ''' </summary>
    Protected WithEvents SliderButton As New PictureBoxEX
    ''' <summary>
    ''' Replaced with a new instance on every updatestatus call.
    ''' </summary>
    Private powerstatus As OpenNETCF.Windows.Forms.BatteryLife
    ''' <summary>
    ''' Path separator used to build every asset path; Slider_Load switches it to "/" when the
    ''' application path has no backslash but does have a forward slash.
    ''' </summary>
    Dim backslashes As String = "\"
    ''' <summary>
    ''' Drag state: 0 means no drag, -1 means the handle was pushed left of the track and is waiting
    ''' for the pointer to come back, and any other value is the pointer X minus the handle's Left
    ''' at the moment of grabbing.
    ''' </summary>
    Dim moveslider As Integer = 0

    ''' <summary>
    ''' Placeholder text shown until the first updatestatus call; carriername keeps its last value
    ''' whenever the registry gives nothing usable.
    ''' </summary>
    Dim thetime As String = "00:00"
    Dim thedate As String = "Moday, January 1"
    Dim carriername As String = "AT&T"

    ''' <summary>
    ''' These start empty, so the first updatestatus sees a change and repaints MidBar and TopLock.
    ''' </summary>
    Dim prevtime As String = ""
    Dim prevdate As String = ""
    Dim prevcarriername As String = ""
    Dim prevss As Integer = -1
    Dim prevps As Integer = -1
    ''' <summary>
    ''' Also assigned to SliderBG.Image in Slider_Load.
    ''' </summary>
    Public sbgimg As Bitmap

    ''' <summary>
    ''' Set to Me at the start of Slider_Load; the Hwnd property reads it, so Hwnd must not be used
    ''' before Load.
    ''' </summary>
    Dim mainForm As Form = Nothing

    ''' <summary>
    ''' Cache for Hwnd; IntPtr.Zero means the handle has not been looked up yet.
    ''' </summary>
    Private _hwnd As IntPtr = IntPtr.Zero

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Hook into the events of the page
        AddHandler MidBar.Paint, AddressOf MidBar_Paint
        ' InitializeComponent must run first, because it creates MidBar, TopLock and the other
        ' designer controls used here.
        AddHandler TopLock.Paint, AddressOf TopLock_Paint
        ' The handle is 48 by 30 pixels at (16, 274) and its arrow image is stretched to that
        ' size.
        SliderButton.Location = New System.Drawing.Point(16, 274)
        SliderButton.Size = New System.Drawing.Size(48, 30)
        SliderButton.SizeMode = PictureBoxSizeMode.StretchImage
        Controls.Add(SliderButton)
        AddHandler SliderButton.MouseDown, AddressOf SliderButton_MouseDown
        AddHandler SliderButton.MouseMove, AddressOf SliderButton_MouseMove
        AddHandler SliderButton.MouseUp, AddressOf SliderButton_MouseUp
    End Sub

    ''' <summary>
    ''' The time is drawn large and centred in MidBar's area, and the date below it, aligned to the
    ''' bottom edge.
    ''' </summary>
    Public Sub MidBar_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If (appclosing = True) Then Exit Sub
        ' Draw inside the MidBar Control with SolidBrushes in Using blocks
        Using whitebrush As New SolidBrush(Color.White), datebrush As New SolidBrush(Color.FromArgb(187, 201, 181))
            Using timeformat As New StringFormat()
                Using dateformat As New StringFormat()
                    timeformat.Alignment = StringAlignment.Center
                    timeformat.LineAlignment = StringAlignment.Center
                    dateformat.Alignment = StringAlignment.Center
                    dateformat.LineAlignment = StringAlignment.Far
                    ' Rectangle is a structure, so these are copies; shifting Y moves only the
                    ' text area (time up 8 pixels, date up 7), not MidBar itself.
                    Dim theArea As Rectangle = MidBar.ClientRectangle
                    Dim theDateArea As Rectangle = MidBar.ClientRectangle
                    theArea.Y -= 8
                    theDateArea.Y -= 7
                    ' Fonts and brushes are created on each paint and released by the Using
                    ' blocks, so no GDI objects outlive the call.
                    Using timefont As New Font("Helvetica LT Light", 41, FontStyle.Regular), datefont As New Font("Helvetica LT Light", 7.9, FontStyle.Regular)
                        e.Graphics.DrawString(thetime, timefont, whitebrush, theArea, timeformat)
                        e.Graphics.DrawString(thedate, datefont, datebrush, theDateArea, dateformat)
                    End Using
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The carrier name is drawn left-aligned and vertically centred, two pixels lower than
    ''' TopLock's own area.
    ''' </summary>
    Public Sub TopLock_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If (appclosing = True) Then Exit Sub
        ' Draw inside the toplock Control with a SolidBrush in a Using block
        Using whitebrush As New SolidBrush(Color.White)
            Using format As New StringFormat()
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center
                Dim theArea As Rectangle = TopLock.ClientRectangle
                theArea.Y += 2
                Using carrierfont As New Font("Arial", 7.5, FontStyle.Bold)
                    e.Graphics.DrawString(carriername, carrierfont, whitebrush, theArea, format)
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Stops the slide-back so the timer does not pull the handle away while it is held. The offset
    ''' mixes the screen coordinate MousePosition with the client-relative Left; Slider_Load moves
    ''' the window to the screen origin.
    ''' </summary>
    Private Sub SliderButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SlideBack.Enabled = False
        moveslider = System.Windows.Forms.Control.MousePosition.X - SliderButton.Left
    End Sub
    ''' <summary>
    ''' The unlock limit is SliderBG.Left + SliderBG.Width - SliderButton.Width - 3; with a track at
    ''' Left 10 and Width 220 and a 48-pixel handle, that is 179. The checks test the handle's
    ''' current Left before moving it, so the handle can first follow the pointer past 179, and the
    ''' next move event snaps it back to 179 and unlocks.
    ''' </summary>
    Private Sub SliderButton_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If (moveslider <> 0) Then
            ' Recovery mode: the handle stays pinned at the track's left edge until the pointer
            ' moves right of SliderBG.Left + 1. Only then is a new grab offset taken from the
            ' handle's current position.
            If (moveslider = -1) Then
                If (System.Windows.Forms.Control.MousePosition.X > (SliderBG.Left + 1)) Then
                    moveslider = System.Windows.Forms.Control.MousePosition.X - SliderButton.Left
                    If (SliderButton.Left > (SliderBG.Left + SliderBG.Width - SliderButton.Width - 3)) Then
                        SliderButton.Left = SliderBG.Left + SliderBG.Width - SliderButton.Width - 3
                        ' The taskbar is restored before disposal, and any error in disposeall is
                        ' swallowed so that Application.Exit still runs.
                        Slider.EnableToolbar(True)
                        Try
                            disposeall()
                        Catch ex As Exception
                            ' Ignore error
                        End Try
                        Application.Exit()
                    ElseIf (SliderButton.Left < (SliderBG.Left + 1)) Then
                        SliderButton.Left = SliderBG.Left + 1
                    Else
                        ' Pointer X minus the grab offset keeps the handle in its place under the
                        ' finger; pointer at 60 with offset 20 puts Left at 40.
                        SliderButton.Left = System.Windows.Forms.Control.MousePosition.X - moveslider
                    End If
                End If
            Else

                ' True while Left is at or right of the track's left edge; otherwise the branch
                ' below switches to recovery mode.
                If (SliderButton.Left + 1 > (SliderBG.Left)) Then
                    If (SliderButton.Left > (SliderBG.Left + SliderBG.Width - SliderButton.Width - 3)) Then
                        SliderButton.Left = SliderBG.Left + SliderBG.Width - SliderButton.Width - 3
                        Slider.EnableToolbar(True)
                        Try
                            disposeall()
                        Catch ex2 As Exception
                            ' Ignore error
                        End Try
                        Application.Exit()
                    ElseIf (SliderButton.Left < (SliderBG.Left + 1)) Then
                        SliderButton.Left = SliderBG.Left + 1
                    Else
                        SliderButton.Left = System.Windows.Forms.Control.MousePosition.X - moveslider
                    End If
                Else
                    ' Marks recovery mode, which the -1 branch above handles on later moves.
                    moveslider = -1
                    SliderButton.Left = SliderBG.Left + 1
                End If
            End If
            ' Repaints the whole form so the composited background is redrawn around the handle's
            ' new position.
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Skipping the background erase means the area is not cleared before OnPaint covers the full
    ''' client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'Do nothing as the OnPaint event will handle it for us
    End Sub
    ''' <summary>
    ''' Each DrawImage takes the part of an image that lies at that control's Bounds and scales it
    ''' to the whole client area. Background, SliderBG and SlideAni are drawn in that order into a
    ''' new bitmap, which is then copied to the screen in one call. Both the bitmap and its Graphics
    ''' are created and disposed on every paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If (appclosing = True) Then Exit Sub
        Dim thegraphics As Graphics
        Dim aBitmap As New Bitmap(Me.Width, Me.Height)
        thegraphics = Graphics.FromImage(aBitmap)
        thegraphics.DrawImage(Background.Image, Me.ClientRectangle, _
                            Background.Bounds, System.Drawing.GraphicsUnit.Pixel)
        thegraphics.DrawImage(SliderBG.Image, Me.ClientRectangle, _
                            SliderBG.Bounds, System.Drawing.GraphicsUnit.Pixel)
        thegraphics.DrawImage(SlideAni.Image, Me.ClientRectangle, _
                            SlideAni.Bounds, System.Drawing.GraphicsUnit.Pixel)
        e.Graphics.DrawImage(aBitmap, 0, 0, Me.ClientRectangle, System.Drawing.GraphicsUnit.Pixel)
        thegraphics.Dispose()
        aBitmap.Dispose()
        'Here we redraw the items that we have made on the image as they are not affected in the thegraphics
        TopLock.Refresh()
        MidBar.Refresh()
        ' The base call runs last, after the composited image and the refreshed text controls.
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Ends the drag and starts the timer that slides the handle back.
    ''' </summary>
    Private Sub SliderButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        moveslider = 0
        SlideBack.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves the handle left by 2 pixels per tick until it reaches SliderBG.Left + 1. With the
    ''' track at 10 and the handle at 60, it reaches 12 after 24 ticks and 10 on the 25th; the 26th
    ''' tick sets it to 11 and stops the timer.
    ''' </summary>
    Private Sub SlideBack_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SlideBack.Tick
        If (SliderButton.Left > (SliderBG.Left + 1)) Then
            SliderButton.Left -= 2
        Else
            SliderButton.Left = SliderBG.Left + 1
            SlideBack.Enabled = False
        End If
    End Sub

    Public Shared Function GetAppPath() As String
        Dim path As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        If path.IndexOf("\") >= 0 Then
            'Check for backslashes first.
            path = path.Substring(0, path.LastIndexOf("\"))
        ElseIf path.IndexOf("/") >= 0 Then
            'Then check for forward slashes. Just in case.
            path = path.Substring(0, path.LastIndexOf("/"))
        End If
        If path.StartsWith("file:///") Then
            'This needs to be checked as it can cause issues if there is still "file:///" at the begining.
            path = path.Remove(0, 8)
        End If
        'Return path.
        Return path
    End Function

    ''' <summary>
    ''' Runs the same taskbar restore and disposal as the unlock path, with errors ignored, so the
    ''' form does not close with the taskbar still hidden.
    ''' </summary>
    Private Sub Slider_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' If the program is closing we want to enable the toolbar again
        Slider.EnableToolbar(True)
        ' And we should make sure to shut down everything gracefully
        Try
            disposeall()
        Catch ex As Exception
            'Ignore error
        End Try
    End Sub

    ''' <summary>
    ''' The handle is found by giving the form mouse capture, reading the capturing window with
    ''' GetCapture, and then releasing the capture. The result is cached in _hwnd, so this runs
    ''' once.
    ''' </summary>
    Private ReadOnly Property Hwnd() As IntPtr
        Get
            If _hwnd = IntPtr.Zero Then
                ' this is a weird way of doing it, but it works for us
                mainForm.Capture = True
                _hwnd = GetCapture()
                mainForm.Capture = False
            End If

            Return _hwnd
        End Get
    End Property
    ''' <summary>
    ''' mainForm must be set before Hwnd is read. The taskbar is hidden before the window is sized
    ''' to the full primary screen.
    ''' </summary>
    Private Sub Slider_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mainForm = Me
        ' If VGA is enabled then you will need to reposition your app, 
        ' once it is active.
        ' Disable the toolbar and set our position
        EnableToolbar(False)
        SetWindowPos(Hwnd, 0, 0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, &H40)
        ' GetAppPath is called again each time here and for every image path, so the same
        ' separator test runs each time.
        If (GetAppPath().IndexOf("\") < 0) Then
            If (GetAppPath().IndexOf("/") >= 0) Then
                backslashes = "/"
            End If
        End If
        ' Set up all of our bitmaps
        Dim wallpaperimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "wallpaper.jpg")
        Me.Background.Image = wallpaperimg
        Dim animimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "slideanis.bmp")
        Dim arrowimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "arrow.bmp")
        Me.sbgimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "slide.bmp")
        Dim topbarimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "toplock.bmp")
        Dim lockbarimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "topbar.bmp")
        Dim bottombarimg As New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Res" & backslashes & "bottombar.bmp")

        Me.SlideAni.Image = animimg
        Me.SlideAni.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.SlideAni.DrawDirection = OpenNETCF.Windows.Forms.DrawDirection.Horizontal
        ' The slide animation starts here and is stopped only in disposeall.
        Me.SlideAni.StartAnimation()

        ' Controls.Add placed the handle behind the designer controls; BringToFront keeps it above
        ' the track.
        Me.SliderButton.BringToFront()
        Me.SliderButton.Image = arrowimg

        Me.SliderBG.Image = Me.sbgimg
        Me.TopLock.Image = topbarimg
        Me.MidBar.Image = lockbarimg
        Me.BottomBar.Image = bottombarimg

        ' Update the time and place the timer
        updatestatus()
        Me.Clock.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared, so the unlock path and the Closing handler can call it during shutdown. If no
    ''' taskbar window has that class name, it returns without doing anything.
    ''' </summary>
    Public Shared Sub EnableToolbar(ByVal enabled As Boolean)
        ' we can get the hwnd of the toolbar by finding its classname
        Dim hwnd As IntPtr = FindWindow("HHTaskBar", Nothing)

        If hwnd = IntPtr.Zero Then
            Return
        End If
        ' 1 shows the window and 0 hides it.
        ShowWindow(hwnd, If(enabled, 1, 0))
        ' and we can simply enable/disable the window
        EnableWindow(hwnd, enabled)
    End Sub

    ''' <summary>
    ''' Reads the clock, the carrier name and the signal level from the registry and the battery
    ''' level from BatteryLife. It repaints the text controls only when their text changed, and
    ''' swaps the icons only when a level changed.
    ''' </summary>
    Public Sub updatestatus()
        thetime = DateTime.Now.ToString("hh:mm")
        ' "hh" is a 12-hour, two-digit hour, so there is at most one leading zero; "09:05" becomes
        ' "9:05".
        If (thetime.StartsWith("0")) Then
            thetime = thetime.TrimStart("0"c)
        End If
        thedate = DateTime.Now.ToString("dddd, MMMM d")
        ' We use these INT's when we need them
        Dim operatorname As String
        Dim signallvl As Integer
        Dim batterylvl As Integer
        Dim regpath As String = "system\state\phone"
        operatorname = Registry.GetString(Registry.RootKey.LocalMachine, regpath, "Current Operator Name")
        ' VB treats Nothing as equal to "", so a missing value, like an empty one or "0", keeps
        ' the previous carrier. Trailing null characters from the registry string are trimmed.
        If (operatorname <> "") And (operatorname <> "0") Then carriername = operatorname.TrimEnd(Chr(0))
        If (thetime <> prevtime) Or (thedate <> prevdate) Then MidBar.Refresh()
        If (prevcarriername <> carriername) Then TopLock.Refresh()
        Me.Refresh()
        prevtime = thetime
        prevdate = thedate
        prevcarriername = carriername
        ' Signal thresholds: 80 and up shows 5.bmp, 60 to 79 shows 4, and so on down to 1 to 19
        ' showing 1.bmp; 0 or any negative value shows 0.bmp. A value of 65 therefore shows 4.bmp.
        signallvl = Registry.GetInt(Registry.RootKey.LocalMachine, regpath, "Signal Strength Raw")
        Dim Signalimg As Bitmap
        Select Case signallvl
            Case Is >= 80
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "5.bmp")
            Case Is >= 60
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "4.bmp")
            Case Is >= 40
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "3.bmp")
            Case Is >= 20
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "2.bmp")
            Case Is >= 1
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "1.bmp")
            Case Else
                Signalimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Signal" & backslashes & "0.bmp")
        End Select
        Dim Batteryimg As Bitmap
        ' A new BatteryLife is created on every call, and any exception counts as an empty
        ' battery.
        Try
            powerstatus = New OpenNETCF.Windows.Forms.BatteryLife
            batterylvl = powerstatus.PowerStatus.BatteryLifePercent
        Catch e As Exception
            batterylvl = 0
        End Try


        ' The steps are 5 percent wide, with 99 and up shown as 100.bmp: 97 shows 95.bmp, 73 shows
        ' 70.bmp and 4 shows 0.bmp.
        Select Case batterylvl
            Case Is >= 99
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "100.bmp")
            Case Is >= 95
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "95.bmp")
            Case Is >= 90
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "90.bmp")
            Case Is >= 85
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "85.bmp")
            Case Is >= 80
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "80.bmp")
            Case Is >= 75
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "75.bmp")
            Case Is >= 70
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "70.bmp")
            Case Is >= 65
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "65.bmp")
            Case Is >= 60
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "60.bmp")
            Case Is >= 55
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "55.bmp")
            Case Is >= 50
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "50.bmp")
            Case Is >= 45
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "45.bmp")
            Case Is >= 40
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "40.bmp")
            Case Is >= 35
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "35.bmp")
            Case Is >= 30
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "30.bmp")
            Case Is >= 25
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "25.bmp")
            Case Is >= 20
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "20.bmp")
            Case Is >= 15
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "15.bmp")
            Case Is >= 10
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "10.bmp")
            Case Is >= 5
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "5.bmp")
            Case Else
                Batteryimg = New Bitmap(GetAppPath() & backslashes & "GFX" & backslashes & "Battery" & backslashes & "0.bmp")
        End Select
        ' The icons are swapped only when a level changes. The prev values start at -1, so the
        ' first call always sets both. The picture that is not shown afterwards is disposed.
        Dim droppedbattery As Image = Batteryimg
        Dim droppedsignal As Image = Signalimg
        ' On a single-line If, both statements after Then run only when the level changed: the old
        ' picture is set aside for disposal and the new one is shown. Otherwise the bitmap just
        ' loaded is the one disposed.
        If (batterylvl <> prevps) Then droppedbattery = Me.BatteryStatus.Image : Me.BatteryStatus.Image = Batteryimg
        If (signallvl <> prevss) Then droppedsignal = Me.SignalStrength.Image : Me.SignalStrength.Image = Signalimg
        If Not droppedbattery Is Nothing Then droppedbattery.Dispose()
        If Not droppedsignal Is Nothing Then droppedsignal.Dispose()
        ' The previous levels are updated only after the comparisons above.
        prevps = batterylvl
        prevss = signallvl
    End Sub

    Private Sub Clock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clock.Tick
        ' The tick interval comes from the Clock component's designer settings; each tick redoes
        ' the full status read and image loading.
        updatestatus()
    End Sub

    Private Sub disposeall()
        ' appclosing is set first, so any paint triggered while the controls are disposed exits
        ' early. The animation is stopped before its control is disposed, the form disposes itself
        ' last, and a forced collection then runs the finalizers.
        appclosing = True
        Me.SlideAni.StopAnimation()
        Me.SlideAni.Dispose()
        Me.SliderBG.Dispose()
        Me.Background.Dispose()
        Me.BatteryStatus.Dispose()
        Me.BottomBar.Dispose()
        Me.MidBar.Dispose()
        Me.SignalStrength.Dispose()
        Me.SliderButton.Dispose()
        TopLock.Dispose()
        Clock.Dispose()
        Dispose()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Class
