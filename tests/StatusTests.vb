''' <summary>The lock screen opens and shows the phone's status.</summary>
Public Class StatusTests
    Private Shared Function Carrier(ByVal name As String) As String
        Return """Current Operator Name""=""" & name & """"
    End Function

    Private Shared Function Signal(ByVal raw As Integer) As String
        ' "x8" writes eight hex digits in two's complement, so -5 becomes fffffffb.
        Return """Signal Strength Raw""=dword:" & raw.ToString("x8")
    End Function

    <Fact>
    Public Sub OpeningHidesTheTaskbarAndShowsTheArt()
        ' Only the Phone key header is written, with no values under it.
        WriteRegistry(PhoneKey)
        OnLockScreen(
            Sub(form)
                AssertTaskbar(False)
                ' Art reads the same file from the GFX folder next to the assembly, and the two
                ' images are compared by their middle pixel.
                Assert.Equal(Art("Res/wallpaper.jpg"), Colour(form.Background.Image))
                Assert.Equal(Art("Res/slide.bmp"), Colour(form.SliderBG.Image))
                Assert.Equal(Art("Res/arrow.bmp"), Colour(CType(Member(form, "SliderButton"), PictureBox).Image))
                Assert.Equal(Art("Res/toplock.bmp"), Colour(form.TopLock.Image))
                Assert.Equal(Art("Res/topbar.bmp"), Colour(form.MidBar.Image))
                Assert.Equal(Art("Res/bottombar.bmp"), Colour(form.BottomBar.Image))
                Assert.True(form.Clock.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub TimeAndDateAreShownOnATwelveHourClock()
        OnLockScreen(
            Sub(form)
                Dim before As String = Date.Now.ToString("h:mm")
                form.updatestatus()
                ' The time is read before and after the update, so a minute boundary falling
                ' between the two calls still passes.
                Assert.Contains(CStr(Member(form, "thetime")), {before, Date.Now.ToString("h:mm")})
                Assert.Equal(Date.Now.ToString("dddd, MMMM d"), Member(form, "thedate"))
            End Sub)
    End Sub

    <Fact>
    Public Sub CarrierNameIsKeptWhenTheValueIsMissingEmptyOrZero()
        ' An empty file means no Phone key at all, and the name starts as "AT&T".
        WriteRegistry()
        OnLockScreen(
            Sub(form)
                Assert.Equal("AT&T", Member(form, "carriername"))
                ' After "Carrier One" is read, an empty name, "0" and a key with no name value
                ' each leave it unchanged.
                For Each value As String In {Carrier("Carrier One"), Carrier(""), Carrier("0"), ""}
                    WriteRegistry(PhoneKey, value)
                    form.updatestatus()
                    Assert.Equal("Carrier One", Member(form, "carriername"))
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub SignalIconFollowsBandsOfTwentyAndChangesOnlyWithTheLevel()
        OnLockScreen(
            Sub(form)
                ' The expected icons follow raw \ 20 + 1 for positive values, for example 79 \ 20
                ' + 1 = 4, and icon 0 for zero or below.
                For Each band In {(80, 5), (79, 4), (20, 2), (19, 1), (1, 1), (0, 0), (-5, 0)}
                    WriteRegistry(PhoneKey, Signal(band.Item1))
                    form.updatestatus()
                    Assert.Equal(Art("Signal/" & band.Item2 & ".bmp"), Colour(form.SignalStrength.Image))
                Next
                Dim shown As Image = form.SignalStrength.Image
                form.updatestatus()
                ' Updating again at the same level keeps the very same Image object.
                Assert.Same(shown, form.SignalStrength.Image)
            End Sub)
    End Sub

    <Fact>
    Public Sub BatteryIconFollowsBandsOfFiveAndAnErrorCountsAsEmpty()
        OnLockScreen(
            Sub(form)
                Try
                    ' Apart from 99 and the unknown 255 (unset), which both expect the full icon,
                    ' levels round down to a multiple of five (72 → 70, 4 → 0); "unreadable" makes
                    ' Byte.Parse throw and expects empty.
                    For Each band In {("99", 100), ("98", 95), ("72", 70), ("5", 5), ("4", 0), ("72", 70), ("unreadable", 0), (Nothing, 100)}
                        Environment.SetEnvironmentVariable("BATTERY_LIFE_PERCENT", band.Item1)
                        form.updatestatus()
                        Assert.Equal(Art("Battery/" & band.Item2 & ".bmp"), Colour(form.BatteryStatus.Image))
                    Next
                Finally
                    Environment.SetEnvironmentVariable("BATTERY_LIFE_PERCENT", Nothing)
                End Try
                Dim shown As Image = form.BatteryStatus.Image
                form.updatestatus()
                Assert.Same(shown, form.BatteryStatus.Image)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClockRefreshesTheStatusEverySecond()
        WriteRegistry(PhoneKey, Carrier("Carrier One"))
        OnLockScreen(
            Sub(form)
                WriteRegistry(PhoneKey, Carrier("Carrier Two"), Signal(15))
                ' 1.5 s lets the Clock timer refresh at least once; raw 15 gives 15 \ 20 + 1 = 1.
                Pump(1500)
                Assert.Equal("Carrier Two", Member(form, "carriername"))
                Assert.Equal(Art("Signal/1.bmp"), Colour(form.SignalStrength.Image))
            End Sub)
    End Sub

    <Fact>
    Public Sub RegistryReadsStringsAndIntsAndGivesDefaultsWhenMissing()
        WriteRegistry(PhoneKey, Carrier("Carrier One"), Signal(65))
        Dim machine As Registry.RootKey = Registry.RootKey.LocalMachine
        ' The key is written in mixed case and read here in lower case; a missing value or key
        ' gives "" or 0.
        Assert.Equal("Carrier One", Registry.GetString(machine, "system\state\phone", "Current Operator Name"))
        Assert.Equal(65, Registry.GetInt(machine, "system\state\phone", "Signal Strength Raw"))
        Assert.Equal("", Registry.GetString(machine, "system\state\phone", "Missing"))
        Assert.Equal(0, Registry.GetInt(machine, "system\state\phone", "Missing"))
        Assert.Equal("", Registry.GetString(machine, "system\state\missing", "Current Operator Name"))
        Assert.Equal(0, Registry.GetInt(machine, "system\state\missing", "Signal Strength Raw"))
    End Sub

    <Fact>
    Public Sub AppPathIsTheProgramsFolderWithoutItsFilePrefix()
        Dim folder As String = Path.GetDirectoryName(GetType(Global.Slider.Slider).Assembly.Location)
        ' Phone's constructor runs the program from "/" because of this trimmed leading "/".
        Assert.Equal(folder.TrimStart("/"c), Global.Slider.Slider.GetAppPath())
    End Sub
End Class
