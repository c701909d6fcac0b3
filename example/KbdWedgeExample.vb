''' <summary>
''' Puts the wedge control in a window to receive reader keystrokes, then prints each swipe and the
''' tracks, names and fields pulled from it.
''' </summary>
Module KbdWedgeExample
    WithEvents Wedge As New KbdWedgeOCX.KbdWedge With {.Dock = DockStyle.Fill}

    Sub Main()
        Dim SwipeForm As New Form With {.Text = "Swipe a card"}
        SwipeForm.Controls.Add(Wedge)
        Application.Run(SwipeForm)
    End Sub

    Sub Wedge_CardDataReceived(ByVal CardData As String) Handles Wedge.CardDataReceived
        Console.WriteLine(CardData)
        Console.WriteLine(Wedge.GetTrack(1, CardData))
        Console.WriteLine(Wedge.GetTrack(2, CardData))
        Console.WriteLine(Wedge.GetLName(CardData))
        Console.WriteLine(Wedge.GetFName(CardData))
        ' With ";" this reads back from "=" to ";", while the next line reads four characters
        ' after "=".
        Console.WriteLine(Wedge.GetDataFromCardData(CardData, "=", 0, ";", True))
        Console.WriteLine(Wedge.GetDataFromCardData(CardData, "=", 0, "4", False))
    End Sub
End Module
