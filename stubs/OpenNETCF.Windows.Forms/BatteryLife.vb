' Stand-in for the phone's battery, read on the phone through BatteryLife of OpenNETCF.Windows.Forms:
' only the members that Slider uses. The charge comes from the environment variable
' BATTERY_LIFE_PERCENT, and is 255 (unknown) when that is unset.
Public Class BatteryLife
    Public ReadOnly Property PowerStatus As PowerStatus
        Get
            Return New PowerStatus()
        End Get
    End Property
End Class

Public Class PowerStatus
    Public ReadOnly Property BatteryLifePercent As Byte
        Get
            Dim percent As String = Environment.GetEnvironmentVariable("BATTERY_LIFE_PERCENT")
            If percent Is Nothing Then Return 255
            Return Byte.Parse(percent)
        End Get
    End Property
End Class
