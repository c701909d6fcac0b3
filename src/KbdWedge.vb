''' <summary>
''' Gathers a card swipe's keystrokes into one string and raises one event once input goes quiet,
''' with parsers for the tracks, names and fields of that text. The first keystroke waits in a loop,
''' while later ones append re-entrantly during that wait.
''' </summary>
Public Class KbdWedge
    Inherits UserControl

    Public Event CardDataReceived(ByVal CardData As String)

    Private CardData As String = ""
    Private Gathering As Boolean

    Public Function GetTrack(ByVal TrackNum As Integer, ByVal Instring As String) As String
        Return GetTrackPrivate(TrackNum, Instring)
    End Function

    Public Function GetFName(ByVal Instring As String) As String
        Return GetFNamePrivate(Instring)
    End Function

    Public Function GetLName(ByVal Instring As String) As String
        Return GetLNamePrivate(Instring)
    End Function

    Public Function GetDataFromCardData(ByVal Instring As String, ByVal RefChar As String, _
    ByVal Displacement As Integer, ByVal NumDigits As String, ByVal DirectionBack As Boolean) As String
        Return GetDataFromCardDataPrivate(Instring, RefChar, Displacement, NumDigits, DirectionBack)
    End Function

    Private Sub KbdWedge_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        'shift state: 1 Shift, 2 Ctrl, 4 Alt
        MyTime = Now
        ' Modifier flags lie above bit 16 of Keys, so Shift plus Ctrl gives &H30000 >> 16 = 3,
        ' matching the codes above.
        CardData &= CovertKeyCodeToAscii(e.KeyCode, e.Modifiers >> 16)
        If Gathering Then Return 'later keystrokes of the swipe come in through Pause's DoEvents

        'the first keystroke waits until none has come for half a second
        Gathering = True
        Do
            Pause(0.1)
        Loop While Now < MyTime.AddSeconds(0.5)
        Gathering = False

        Dim Data As String = StripStxEtxLrc(CardData)
        ' Cleared before raising, so the next swipe starts from empty.
        CardData = ""
        RaiseEvent CardDataReceived(Data)
    End Sub
End Class
