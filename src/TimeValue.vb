Partial Public Structure TimeValue

    ''' <summary>
    ''' Sets the value from milliseconds; values past the range stop at its ends.
    ''' </summary>
    Private Sub pu(ByVal milli As Long)
        Const limit As Long = Long.MaxValue \ TimeSpan.TicksPerMillisecond
        _ticks = If(milli > limit, Long.MaxValue, If(milli < -limit, -Long.MaxValue, milli * TimeSpan.TicksPerMillisecond))
    End Sub

    ''' <summary>
    ''' Sets the value from a time span text such as "01:30:00".
    ''' </summary>
    Private Sub pu(ByVal text As String)
        _ticks = TimeSpan.Parse(text, Globalization.CultureInfo.InvariantCulture).Ticks
    End Sub

End Structure
