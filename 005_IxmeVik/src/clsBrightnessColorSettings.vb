''' <summary>
''' Serializable holders for brightness and colour correction: one group holds a day/night flag and
''' an array of per-entry day and night settings. The array is unset until assigned, and each entry
''' defaults to 100% brightness and -1 correction.
''' </summary>
<Serializable()>
Public Class clsBrightnessColorSettings
    Public DaytimeModeLastUsed As Boolean = True
    'True = day, false = night
    Public clsBC() As clsBrightessColor
End Class

<Serializable()>
Public Class clsBrightessColor

    Private myDayBrightness As Single = 100.0F
    Public Property sDayBrightnessPercentage As Single
        Get
            Return myDayBrightness
        End Get
        Set(ByVal value As Single)
            myDayBrightness = value
        End Set
    End Property
    ''' <summary>
    ''' -1 as a 32-bit ARGB value is &amp;HFFFFFFFF, which Color.FromArgb reads as opaque white.
    ''' </summary>
    Private myDayClrCorrect As Integer = -1
    Public Property clrDayColorCorrection_ARGB As Integer
        Get
            Return myDayClrCorrect
        End Get
        Set(ByVal value As Integer)
            myDayClrCorrect = value
        End Set
    End Property
    ''' <summary>
    ''' Night values are stored separately from day values, so switching modes needs no
    ''' recalculation here.
    ''' </summary>
    Private myNightBrightness As Single = 100.0F
    Public Property sNightBrightnessPercentage As Single
        Get
            Return myNightBrightness
        End Get
        Set(ByVal value As Single)
            myNightBrightness = value
        End Set
    End Property
    Private myNightClrCorrect As Integer = -1
    Public Property clrNightColorCorrection_ARGB As Integer
        Get
            Return myNightClrCorrect
        End Get
        Set(ByVal value As Integer)
            myNightClrCorrect = value
        End Set
    End Property
End Class
