''' <summary>
''' Drives the wedge with simulated keystrokes and checks the parsers against a two-track sample
''' card. The tests cover both fields that are found and the empty results for absent tracks or
''' misplaced separators.
''' </summary>
Public Class KbdWedgeTests
    Const Card As String = "%B1234^DOE/JOHN^?;1234=5678?"
    ReadOnly Wedge As New KbdWedge

    'lets a test press a key as the reader does
    Class TypedWedge
        Inherits KbdWedge
        Sub Press(ByVal Key As Keys)
            OnKeyDown(New KeyEventArgs(Key))
        End Sub
    End Class

    <Fact>
    Sub SwipeRaisesOneEventWithTheWholeText()
        Dim Typed As New TypedWedge
        Dim Swipes As New List(Of String)
        AddHandler Typed.CardDataReceived, Sub(Data) Swipes.Add(Data)
        ' Creates the handle that BeginInvoke needs. The queued presses run only while the first
        ' press's wait pumps messages, so all five keys land in one swipe.
        Typed.CreateControl()
        For Each Key In {Keys.B, Keys.D1, Keys.Shift Or Keys.OemQuestion, Keys.Enter}
            Typed.BeginInvoke(Sub() Typed.Press(Key))
        Next
        Typed.Press(Keys.Shift Or Keys.D5)
        ' Shift with 5 gives %, Shift with / gives ?, and Enter gives a carriage return.
        Assert.Equal({"%B1?" & vbCr}, Swipes)
    End Sub

    <Fact>
    Sub GetTrackReturnsATrackWithItsSentinels()
        Assert.Equal("%B1234^DOE/JOHN^?", Wedge.GetTrack(1, Card))
        Assert.Equal(";1234=5678?", Wedge.GetTrack(2, Card))
    End Sub

    <Fact>
    Sub GetTrackReturnsEmptyForAnUnknownTrackOrAMissingSentinel()
        Assert.Equal("", Wedge.GetTrack(6, Card))
        Assert.Equal("", Wedge.GetTrack(3, Card))
        Assert.Equal("", Wedge.GetTrack(1, "%B1234"))
    End Sub

    <Fact>
    Sub NamesComeFromTrackOne()
        Assert.Equal("DOE", Wedge.GetLName(Card))
        Assert.Equal("JOHN", Wedge.GetFName(Card))
    End Sub

    <Fact>
    Sub NamesAreEmptyWhenTheSeparatorsAreOutOfPlace()
        Assert.Equal("", Wedge.GetLName("%BDOE/JOHN^1234^?"))
        Assert.Equal("", Wedge.GetFName("%BDOE/JOHN?"))
        Assert.Equal("", Wedge.GetLName(";1234=5678?"))
    End Sub

    <Fact>
    Sub GetDataFromCardDataReadsAfterAndBeforeTheSeparator()
        Assert.Equal("5678", Wedge.GetDataFromCardData(Card, "=", 0, "4", False))
        Assert.Equal("1234", Wedge.GetDataFromCardData(Card, "=", 0, ";", True))
    End Sub

    <Fact>
    Sub GetDataFromCardDataCountsRepeatedSeparators()
        ' "==" picks the second "="; the digit count then takes two characters after it. A third
        ' "=" is missing, so the next call yields empty.
        Assert.Equal("56", Wedge.GetDataFromCardData("1=2=56", "==", 0, "2", False))
        Assert.Equal("", Wedge.GetDataFromCardData("1=2=56", "===", 0, "2", False))
    End Sub

    <Fact>
    Sub GetDataFromCardDataMeasuresTheFieldForwardToASeparatorLessTheDisplacement()
        ' The span from "=" to "^" is 1234, four characters. A displacement of 1 skips one
        ' character and shortens the length to three, giving 234.
        Assert.Equal("234", Wedge.GetDataFromCardData("ab=1234^x", "=", 1, "^", False))
    End Sub
End Class
