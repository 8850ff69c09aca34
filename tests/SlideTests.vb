''' <summary>The handle, the slide to unlock and the hint.</summary>
Public Class SlideTests
    ''' <summary>
    ''' Reads the form's non-public SliderButton through Member, which looks for a field of that
    ''' name first and falls back to a property.
    ''' </summary>
    Private Shared Function Handle(ByVal form As Global.Slider.Slider) As PictureBoxEX
        Return CType(Member(form, "SliderButton"), PictureBoxEX)
    End Function

    ''' <summary>
    ''' Renders the control into a new bitmap of the control's own size so its pixels can be read
    ''' back; the caller owns the bitmap.
    ''' </summary>
    Private Shared Function Shot(ByVal control As Control) As Bitmap
        Dim picture As New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(picture, control.ClientRectangle)
        Return picture
    End Function

    <Fact>
    Public Sub SlidingPastTheEndOfTheTrackUnlocks()
        OnLockScreen(
            Sub(form)
                ' Mouse puts the screen pointer at x on row 290 before raising the event, and the
                ' event args carry zero coordinates, so positions reach the form only through
                ' Cursor.Position.
                Mouse(Handle(form), 26, "OnMouseDown")
                Mouse(Handle(form), 176, "OnMouseMove")
                Mouse(Handle(form), 176, "OnMouseMove")
                ' The handle moves by the pointer's travel from its resting left of 16: 16 + (176
                ' − 26) = 166, and the taskbar is still hidden there.
                Assert.Equal(166, Handle(form).Left)
                AssertTaskbar(False)
                ' One pixel further, at 177, the form is expected to give the taskbar back, set
                ' appclosing and dispose itself.
                Mouse(Handle(form), 177, "OnMouseMove")
                Mouse(Handle(form), 177, "OnMouseMove")
                AssertTaskbar(True)
                Assert.True(form.appclosing)
                Assert.True(form.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub HandleFollowsThePointerAndWaitsAtTheLeftEnd()
        OnLockScreen(
            Sub(form)
                Dim slider As PictureBoxEX = Handle(form)
                Mouse(slider, 36, "OnMouseDown")
                Mouse(slider, 66, "OnMouseMove")
                ' A press at 36 and a move to 66 shift the handle 30 pixels, from 16 to 46.
                Assert.Equal(46, slider.Left)
                Mouse(slider, 20, "OnMouseMove")
                Mouse(slider, 20, "OnMouseMove")
                ' Moving to 20 would give 16 + (20 − 36) = 0, but the handle stops at 16, its left
                ' end, and moveslider reads -1.
                Assert.Equal(16, slider.Left)
                Assert.Equal(-1, Member(form, "moveslider"))
                Mouse(slider, 16, "OnMouseMove")
                Assert.Equal(-1, Member(form, "moveslider"))
                Mouse(slider, 40, "OnMouseMove")
                Mouse(slider, 60, "OnMouseMove")
                ' The asserted 36 equals 16 + (60 − 40), so after waiting at the left end the
                ' travel counts from the move to 40, not from the press at 36.
                Assert.Equal(36, slider.Left)
            End Sub)
    End Sub

    <Fact>
    Public Sub LetGoTheHandleSpringsBackTwoPixelsATickToItsPlace()
        OnLockScreen(
            Sub(form)
                Dim slider As PictureBoxEX = Handle(form)
                Mouse(slider, 26, "OnMouseDown")
                Mouse(slider, 111, "OnMouseMove")
                Mouse(slider, 111, "OnMouseUp")
                ' Dragging to 111 leaves the handle at 16 + (111 − 26) = 101, and letting go
                ' starts the SlideBack timer.
                Assert.True(form.SlideBack.Enabled)
                ' Invoking the tick handler directly makes one step visible without timing: 101 −
                ' 2 = 99.
                GetType(Global.Slider.Slider).GetMethod("SlideBack_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form.SlideBack, EventArgs.Empty})
                Assert.Equal(99, slider.Left)
                Mouse(slider, 109, "OnMouseDown")
                ' Pressing the handle again stops the spring-back.
                Assert.False(form.SlideBack.Enabled)
                Mouse(slider, 109, "OnMouseUp")
                ' Pumping messages for a second lets the timer's ticks run until the handle rests
                ' at 16 and the timer is off.
                Pump(1000)
                Assert.Equal(16, slider.Left)
                Assert.False(form.SlideBack.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingAnyOtherWayGivesTheTaskbarBack()
        OnLockScreen(
            Sub(form)
                ' While the lock screen is shown, the taskbar is hidden and disabled.
                AssertTaskbar(False)
                form.Close()
                AssertTaskbar(True)
                Assert.True(form.appclosing)
            End Sub)
    End Sub

    <Fact>
    Public Sub MagentaOfTheHandleShowsTheTrackBehindItAndNothingIsDrawnWhenClosing()
        OnLockScreen(
            Sub(form)
                ' Each point of the half-size track has its own colour: red 5 a column, green 7 a row.
                Dim track As New Bitmap(404, 68)
                For x As Integer = 0 To 403
                    For y As Integer = 0 To 67
                        track.SetPixel(x, y, Color.FromArgb(Math.Min(255, (x \ 2) * 5), (y \ 2) * 7, 0))
                    Next
                Next
                ' The generated track replaces the form's sbgimg, so the colours read below come
                ' from it.
                form.sbgimg = track
                ' The arrow's left half is white and its right half magenta.
                Dim arrow As New Bitmap(48, 30)
                Using g As Graphics = Graphics.FromImage(arrow)
                    g.Clear(Color.White)
                    g.FillRectangle(Brushes.Magenta, 24, 0, 24, 30)
                End Using
                Handle(form).Image = arrow
                Dim picture As Bitmap = Shot(Handle(form))
                Assert.Equal(Color.White.ToArgb(), picture.GetPixel(10, 10).ToArgb())
                ' The handle sits at (1, 2) of the track, so its point (30, 10) shows the track's (31, 12).
                Assert.InRange(CInt(picture.GetPixel(30, 10).R), 31 * 5 - 2, 31 * 5 + 2)
                ' A tolerance of 2 on each channel allows for small colour differences when the
                ' track is drawn.
                Assert.InRange(CInt(picture.GetPixel(30, 10).G), 12 * 7 - 2, 12 * 7 + 2)
                form.appclosing = True
                Using g As Graphics = Graphics.FromImage(picture)
                    g.Clear(Color.Blue)
                End Using
                Handle(form).DrawToBitmap(picture, Handle(form).ClientRectangle)
                ' With appclosing set, the handle paints nothing over the blue.
                Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(30, 10).ToArgb())
            End Sub)
    End Sub

    <Fact>
    Public Sub HintPlaysFrameByFrameUntilTheScreenCloses()
        OnLockScreen(
            Sub(form)
                Pump(600)
                Dim frame As Color = Colour(Shot(form.SlideAni))
                Pump(200)
                ' 200 ms later the hint's middle colour differs, so it has moved to another frame.
                Assert.NotEqual(frame, Colour(Shot(form.SlideAni)))
                form.Close()
                ' Closing the form disposes the hint control, which also disposes its frame timer.
                Assert.True(form.SlideAni.IsDisposed)
            End Sub)
    End Sub
End Class
