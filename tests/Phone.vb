Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the lock screen as the program does, on the phone's stand-ins: the coredll registry file,
''' the taskbar and the pointer.
''' </summary>
Module Phone
    Public Const PhoneKey As String = "[HKEY_LOCAL_MACHINE\System\State\Phone]"
    Private ReadOnly registryFile As String = Path.Combine(Path.GetTempPath(), "slider-tests.reg")

    <DllImport("coredll.dll")>
    Private Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("coredll.dll")>
    Private Function ShowWindow(ByVal hWnd As IntPtr, ByVal visible As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll")>
    Private Function EnableWindow(ByVal hwnd As IntPtr, ByVal enabled As Boolean) As Boolean
    End Function

    Sub New()
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", registryFile)
        ' GetAppPath drops the leading "/" of the program's folder, so the program runs from "/".
        Environment.CurrentDirectory = "/"
    End Sub

    Public Sub WriteRegistry(ByVal ParamArray lines() As String)
        File.WriteAllLines(registryFile, lines)
    End Sub

    ''' <summary>Shows the lock screen on a thread of its own, as the program's default instance.</summary>
    Public Sub OnLockScreen(ByVal body As Action(Of Global.Slider.Slider))
        Dim failure As Exception = Nothing
        Dim ui As New Thread(
            Sub()
                Dim form As Global.Slider.Slider = Global.Slider.My.MyProject.Forms.Slider
                Try
                    form.Show()
                    form.Location = Point.Empty
                    body(form)
                Catch ex As Exception
                    failure = ex
                Finally
                    If Not form.IsDisposed Then form.Close()
                End Try
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Thread.Sleep(1)
        Loop
    End Sub

    Public Function Member(ByVal form As Global.Slider.Slider, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim field As FieldInfo = GetType(Global.Slider.Slider).GetField(name, flags)
        If field IsNot Nothing Then Return field.GetValue(form)
        Return GetType(Global.Slider.Slider).GetProperty(name, flags).GetValue(form)
    End Function

    ''' <summary>Moves the pointer to x on the track's row and raises OnMouseDown, OnMouseMove or OnMouseUp.</summary>
    Public Sub Mouse(ByVal handle As Control, ByVal x As Integer, ByVal raise As String)
        Cursor.Position = New Point(x, 290)
        GetType(Control).GetMethod(raise, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(handle, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ''' <summary>Asks coredll for the taskbar's state, leaving it as it is when it is as expected.</summary>
    Public Sub AssertTaskbar(ByVal shownAndEnabled As Boolean)
        Dim taskbar As IntPtr = FindWindow("HHTaskBar", Nothing)
        Assert.Equal(shownAndEnabled, ShowWindow(taskbar, If(shownAndEnabled, 1, 0)) <> IntPtr.Zero)
        Assert.Equal(shownAndEnabled, Not EnableWindow(taskbar, shownAndEnabled))
    End Sub

    ''' <summary>The colour of the image's middle pixel; each placeholder in GFX is one colour of its own.</summary>
    Public Function Colour(ByVal image As Image) As Color
        Return CType(image, Bitmap).GetPixel(image.Width \ 2, image.Height \ 2)
    End Function

    Public Function Art(ByVal file As String) As Color
        Using image As New Bitmap(Path.Combine(Path.GetDirectoryName(GetType(Global.Slider.Slider).Assembly.Location), "GFX", file))
            Return Colour(image)
        End Using
    End Function
End Module
