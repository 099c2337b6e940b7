''' <summary>
''' Tracks the playback position by anchoring Stime to the system Timer; GetTime scales elapsed
''' seconds by the tempo factor, while SetTime and the Tempo setter move Stime so that the position
''' stays continuous.
''' </summary>
Public Class PlayerClockClass
    Private Stime As Double
    Private wTempo As Single = 1

    Public Property Tempo As Single
        ' Tempo ist prozentual    -50 .. 0 .. 100
        '                         0.5    1     2
        Get
            Return (wTempo - 1) * 100
        End Get
        Set(value As Single)
            Dim LastTime = GetTime()
            wTempo = 1 + value / 100
            ' Re-anchoring keeps the reported time from jumping; at 10 s, setting Tempo to 100
            ' gives factor 2 and Stime = Timer − 5, so GetTime still returns 10.
            SetTime(LastTime)
        End Set
    End Property

    Sub Reset()
        Stime = DateAndTime.Timer
    End Sub

    Function GetTime() As Double
        Dim r As Double = DateAndTime.Timer - Stime
        If r < 0 Then
            ' Mitternacht (am App-Ende) berücksichtigen, dann gehts zum Tagesanfang zurück
            ' und Timer liefert ständig kleinere Werte
            Stime = -(86400 - Stime)
            r = DateAndTime.Timer - Stime
        End If

        Return r * wTempo
    End Function

    Sub SetTime(Secs As Double)
        Stime = DateAndTime.Timer - Secs / wTempo
    End Sub
End Class
