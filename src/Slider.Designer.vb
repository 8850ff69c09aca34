<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Slider
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SliderBG = New System.Windows.Forms.PictureBox
        Me.SlideBack = New System.Windows.Forms.Timer
        Me.Background = New System.Windows.Forms.PictureBox
        Me.SignalStrength = New System.Windows.Forms.PictureBox
        Me.BatteryStatus = New System.Windows.Forms.PictureBox
        Me.BottomBar = New System.Windows.Forms.PictureBox
        Me.MidBar = New System.Windows.Forms.PictureBox
        Me.Clock = New System.Windows.Forms.Timer
        Me.SlideAni = New OpenNETCF.Windows.Forms.AnimateCtl
        Me.TopLock = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'SliderBG
        '
        Me.SliderBG.Location = New System.Drawing.Point(15, 272)
        Me.SliderBG.Name = "SliderBG"
        Me.SliderBG.Size = New System.Drawing.Size(202, 34)
        Me.SliderBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'SlideBack
        '
        Me.SlideBack.Interval = 1
        '
        'Background
        '
        Me.Background.Location = New System.Drawing.Point(0, 0)
        Me.Background.Name = "Background"
        Me.Background.Size = New System.Drawing.Size(240, 320)
        Me.Background.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'SignalStrength
        '
        Me.SignalStrength.Location = New System.Drawing.Point(0, 0)
        Me.SignalStrength.Name = "SignalStrength"
        Me.SignalStrength.Size = New System.Drawing.Size(30, 20)
        Me.SignalStrength.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'BatteryStatus
        '
        Me.BatteryStatus.Location = New System.Drawing.Point(209, 0)
        Me.BatteryStatus.Name = "BatteryStatus"
        Me.BatteryStatus.Size = New System.Drawing.Size(31, 20)
        Me.BatteryStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'BottomBar
        '
        Me.BottomBar.Location = New System.Drawing.Point(0, 257)
        Me.BottomBar.Name = "BottomBar"
        Me.BottomBar.Size = New System.Drawing.Size(240, 63)
        Me.BottomBar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'MidBar
        '
        Me.MidBar.Location = New System.Drawing.Point(0, 20)
        Me.MidBar.Name = "MidBar"
        Me.MidBar.Size = New System.Drawing.Size(240, 70)
        Me.MidBar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Clock
        '
        Me.Clock.Interval = 1000
        '
        'SlideAni
        '
        Me.SlideAni.AutoStartAnimation = False
        Me.SlideAni.BackColor = System.Drawing.Color.Black
        Me.SlideAni.DelayInterval = 65
        Me.SlideAni.FrameHeight = 12
        Me.SlideAni.FrameWidth = 112
        Me.SlideAni.Location = New System.Drawing.Point(89, 282)
        Me.SlideAni.LoopCount = -1
        Me.SlideAni.Name = "SlideAni"
        Me.SlideAni.Size = New System.Drawing.Size(112, 12)
        Me.SlideAni.TabIndex = 37
        '
        'TopLock
        '
        Me.TopLock.Location = New System.Drawing.Point(30, 0)
        Me.TopLock.Name = "TopLock"
        Me.TopLock.Size = New System.Drawing.Size(179, 20)
        Me.TopLock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Slider
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.ControlBox = False
        Me.Controls.Add(Me.BatteryStatus)
        Me.Controls.Add(Me.SignalStrength)
        Me.Controls.Add(Me.TopLock)
        Me.Controls.Add(Me.SlideAni)
        Me.Controls.Add(Me.MidBar)
        Me.Controls.Add(Me.SliderBG)
        Me.Controls.Add(Me.BottomBar)
        Me.Controls.Add(Me.Background)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Slider"
        Me.Text = "Slider"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SliderBG As System.Windows.Forms.PictureBox
    Friend WithEvents SlideBack As System.Windows.Forms.Timer
    Friend WithEvents Background As System.Windows.Forms.PictureBox
    Friend WithEvents SignalStrength As System.Windows.Forms.PictureBox
    Friend WithEvents BatteryStatus As System.Windows.Forms.PictureBox
    Friend WithEvents BottomBar As System.Windows.Forms.PictureBox
    Friend WithEvents MidBar As System.Windows.Forms.PictureBox
    Friend WithEvents Clock As System.Windows.Forms.Timer
    Friend WithEvents SlideAni As OpenNETCF.Windows.Forms.AnimateCtl
    Friend WithEvents TopLock As System.Windows.Forms.PictureBox

End Class
