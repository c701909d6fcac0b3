Module Module2
    Public MyTime As Date
    Function StripStxEtxLrc(ByVal Instring As String) As String

        Dim stx As Integer
        Dim etx As Integer
        ' Text after the ETX, such as an LRC byte, is dropped. Without both STX and a later ETX,
        ' the input comes back unchanged.
        stx = InStr(1, Instring, Chr(2))
        etx = InStr(stx + 1, Instring, Chr(3))
        If stx > 0 And etx > 0 Then
            Return Mid(Instring, stx + 1, etx - stx - 1)
        Else
            Return Instring
        End If

    End Function

    ''' <summary>
    ''' TrackNum 0 returns the whole string. Tracks 1 to 5 start at their own sentinel and end at
    ''' the first "?" after it, with both sentinels kept. Example: "%B12?;34?" gives "%B12?" for
    ''' track 1 and ";34?" for track 2.
    ''' </summary>
    Function GetTrackPrivate(ByVal TrackNum As Integer, ByVal Instring As String) As String

        'Returns the selected track data. If track data does not exist a null string will be returned
        'on any error, null string will be returned

        Dim StartChar As Integer
        Dim EndChar As Integer

        On Error GoTo BadExit

        Select Case TrackNum
            Case 0
                StartChar = 1
                EndChar = Len(Instring)
            Case 1
                StartChar = InStr(Instring, "%")
                If StartChar = 0 Then Return "" 'empty track
                EndChar = InStr(StartChar, Instring, "?")

                If EndChar = 0 Then Return "" 'if there is no end character then bad data

            Case 2
                StartChar = InStr(Instring, ";")
                If StartChar = 0 Then Return "" 'empty track
                EndChar = InStr(StartChar, Instring, "?")

                If EndChar = 0 Then Return "" 'if there is no end character then bad data

            Case 3
                StartChar = InStr(Instring, "+")
                If StartChar = 0 Then Return "" 'empty track
                EndChar = InStr(StartChar, Instring, "?")

                If EndChar = 0 Then Return "" 'if there is no end character then bad data
            Case 4
                StartChar = InStr(Instring, "#")
                If StartChar = 0 Then Return "" 'empty track
                EndChar = InStr(StartChar, Instring, "?")

                If EndChar = 0 Then Return "" 'if there is no end character then bad data
            Case 5
                StartChar = InStr(Instring, "!")
                If StartChar = 0 Then Return "" 'empty track
                EndChar = InStr(StartChar, Instring, "?")

                If EndChar = 0 Then Return "" 'if there is no end character then bad data

        End Select

        ' Any other TrackNum leaves both positions at 0, so Mid raises an error and the function
        ' returns an empty string.
        Return Mid(Instring, StartChar, EndChar - StartChar + 1)
BadExit:
        Return ""
    End Function
    Function GetFNamePrivate(ByVal Instring As String) As String
        On Error GoTo BadExit

        ' With no "%", InStr returns 0 and the first character of the string is read as the card
        ' type.
        Dim CardType As String = Mid(Instring, InStr(Instring, "%") + 1, 1)

        Select Case CardType
            Case "A"
                ' Returns the trimmed text between the first "/" and the next "^". Example:
                ' "%BDOE/JOHN ^" gives "JOHN". A missing "/" or "^" raises an error and returns an
                ' empty string.
                Return Trim(Mid(Instring, InStr(Instring, "/") + 1, InStr(InStr(Instring, "/"), Instring, "^") - (InStr(Instring, "/") + 1)))
            Case "B"
                Return Trim(Mid(Instring, InStr(Instring, "/") + 1, InStr(InStr(Instring, "/"), Instring, "^") - (InStr(Instring, "/") + 1)))
            Case Else
                Return ""
        End Select

BadExit:
        Return ""
    End Function
    Function GetLNamePrivate(ByVal Instring As String) As String
        'Gets LastName from a track one string - if the data can't be found in the instring string return null string 
        'Also return Null String on any error

        On Error GoTo BadExit

        Dim CardType As String = Mid(Instring, InStr(Instring, "%") + 1, 1)

        Select Case CardType
            Case "A"
                ' Takes the text from just after the first "A" up to the first "/". This result is
                ' not trimmed.
                Return Mid(Instring, InStr(Instring, "A") + 1, InStr(Instring, "/") - (InStr(Instring, "A") + 1))
            Case "B"
                ' Example: "%B1234^DOE/JOHN^" gives "DOE". If "/" comes before "^", the length is
                ' negative and an empty string is returned.
                Return Mid(Instring, InStr(Instring, "^") + 1, InStr(Instring, "/") - (InStr(Instring, "^") + 1))
            Case Else
                Return ""
        End Select

BadExit:
        Return ""
    End Function
    ''' <summary>
    ''' Repeating RefChar picks a later occurrence: "==" means the second "=". A non-numeric
    ''' NumDigits names the closing separator the same way. An occurrence count past what the string
    ''' holds raises an out-of-range error and returns an empty string.
    ''' </summary>
    Function GetDataFromCardDataPrivate(ByVal Instring As String, ByVal RefChar As String, _
    ByVal Displacement As Integer, ByVal NumDigits As String, ByVal DirectionBack As Boolean) As String
        'Gets data before or after a refernce character within the instring data - if data not found returns null string
        'Displacement - displacement from the reference character - example - refchar = '=' displacement = 2 - the data starts two bytes after the equal sign
        'NumDigits - lenght of the data returned - can be a string that names a field seperator character such as "="
        'DirectionBack - flag - if true the data is read before the reference character

        Dim FieldList() As Integer
        Dim FieldList2() As Integer
        Dim FieldSepC As Integer
        Dim FieldSep2C As Integer
        Dim FieldLength As Integer

        On Error GoTo BadExit

        FieldList = FieldSeperatorLocation(Left(RefChar, 1), Instring)

        FieldSepC = FieldList(Len(RefChar) - 1) 'field count will be one greater than the length of the refchar

        'finding this field seperator
        If Not IsNumeric(NumDigits) Then
            FieldList2 = FieldSeperatorLocation(Left(NumDigits, 1), Instring)
            FieldSep2C = FieldList2(Len(NumDigits) - 1) 'field count will be one greater than the length of the NumDigits string
        End If

        'check if the direction back flag has been set if not set to defaults
        If IsNothing(DirectionBack) Then

            If RefChar = "?" Then
                DirectionBack = True
            Else
                DirectionBack = False
            End If

        End If


        If DirectionBack Then
            If Not IsNumeric(NumDigits) Then 'calculate length if it names a field seperator
                ' The length is the gap between the two separators. Example: "ab=1234^x" with
                ' RefChar "^" (position 8) and NumDigits "=" (position 3) gives 8-3-1 = 4, so the
                ' start is 4 and the result is "1234".
                FieldLength = FieldSepC - FieldSep2C - 1
                NumDigits = CStr(FieldLength)
            End If
            ' Going back, Displacement moves the start further left. A start below 1 raises an
            ' error and returns an empty string.
            Return Mid(Instring, FieldSepC - CInt(NumDigits) - Displacement, CInt(NumDigits))
        Else
            If Not IsNumeric(NumDigits) Then 'calculate length if it names a field seperator
                ' Example: "ab=1234^x" with RefChar "=" and NumDigits "^" gives 8-3-1 = 4. Then
                ' Displacement 1 leaves 3 characters starting at 5, which is "234".
                FieldLength = FieldSep2C - FieldSepC - 1
                If FieldLength > 0 Then 'if this is true then the field separator is found
                    FieldLength = FieldLength - Displacement
                    NumDigits = CStr(FieldLength)
                Else
                    'the NumDigits argument will be the default
                End If

            End If
            Return Mid(Instring, FieldSepC + Displacement + 1, CInt(NumDigits))

        End If

BadExit:

        Return ""
    End Function
    ''' <summary>
    ''' The positions are 1-based and in string order. When there is no match, the array holds a
    ''' single 0 and is never empty. Example: "=" in "a=b=c" gives {2, 4}.
    ''' </summary>
    Function FieldSeperatorLocation(ByVal FieldSep As String, _
                                    ByVal Instring As String) As Integer()
        'Returns an array that contains the location of the field seperators in the string. 
        'Field Seperator string can be the first character after the Start char - STX or a CHR(&H) character that is not an STX. ETX or LRC character

        Dim FieldList() As Integer
        Dim I As Integer
        Dim CurVal As Integer

        ReDim FieldList(0)

        I = 0
        CurVal = InStr(Instring, FieldSep)
        FieldList(0) = CurVal

        Do While CurVal > 0
            I += 1
            ' The search restarts one past the previous hit, so each occurrence is counted once.
            CurVal = InStr(FieldList(I - 1) + 1, Instring, FieldSep)
            If CurVal > 0 Then
                ReDim Preserve FieldList(I)
                FieldList(I) = CurVal
            End If
        Loop

        Return FieldList
    End Function
    ''' <summary>
    ''' Pending UI messages and event handlers run during the wait, so callers can be re-entered.
    ''' The loop body always runs at least once, even when Seconds is zero or negative, and it keeps
    ''' polling the wall clock until the time is reached.
    ''' </summary>
    Sub Pause(ByVal Seconds As Single)
        Dim CurTime As DateTime = Now.AddSeconds(Seconds)

        Do
            Application.DoEvents()

        Loop While Now < CurTime
    End Sub
    ''' <summary>
    ''' Only a shiftstate of exactly 1 selects the shifted character. The mapping follows a US
    ''' keyboard layout, and unlisted key codes return an empty string.
    ''' </summary>
    Function CovertKeyCodeToAscii(ByVal keycode As Integer, ByVal shiftstate As Integer) As String
        Dim asciistr As String = ""
        Select Case keycode
            Case Keys.D0
                If shiftstate = 1 Then
                    asciistr = ")"
                Else
                    asciistr = "0"
                End If
            Case Keys.D1
                If shiftstate = 1 Then
                    asciistr = "!"
                Else
                    asciistr = "1"
                End If
            Case Keys.D2
                If shiftstate = 1 Then
                    asciistr = "@"
                Else
                    asciistr = "2"
                End If
            Case Keys.D3
                If shiftstate = 1 Then
                    asciistr = "#"
                Else
                    asciistr = "3"
                End If
            Case Keys.D4
                If shiftstate = 1 Then
                    asciistr = "$"
                Else
                    asciistr = "4"
                End If
            Case Keys.D5
                If shiftstate = 1 Then
                    asciistr = "%"
                Else
                    asciistr = "5"
                End If
            Case Keys.D6
                If shiftstate = 1 Then
                    asciistr = "^"
                Else
                    asciistr = "6"
                End If
            Case Keys.D7
                If shiftstate = 1 Then
                    asciistr = "&"
                Else
                    asciistr = "7"
                End If
            Case Keys.D8
                If shiftstate = 1 Then
                    asciistr = "*"
                Else
                    asciistr = "8"
                End If
            Case Keys.D9
                If shiftstate = 1 Then
                    asciistr = "("
                Else
                    asciistr = "9"
                End If
            Case Keys.A To Keys.Z 'letters
                ' Letters are always returned in upper case, whatever the shift state.
                asciistr = Chr(keycode)
            Case Keys.Enter
                asciistr = vbCr
            Case Keys.Space
                asciistr = " "
            Case Keys.OemSemicolon
                If shiftstate = 1 Then
                    asciistr = ":"
                Else
                    asciistr = ";"
                End If
            Case Keys.Oemplus
                If shiftstate = 1 Then
                    asciistr = "+"
                Else
                    asciistr = "="
                End If
            Case Keys.Oemcomma
                If shiftstate = 1 Then
                    asciistr = "<"
                Else
                    asciistr = ","
                End If
            Case Keys.OemMinus
                If shiftstate = 1 Then
                    asciistr = "_"
                Else
                    asciistr = "-"
                End If
            Case Keys.OemPeriod
                If shiftstate = 1 Then
                    asciistr = ">"
                Else
                    asciistr = "."
                End If
            Case Keys.OemQuestion
                If shiftstate = 1 Then
                    asciistr = "?"
                Else
                    asciistr = "/"
                End If
            Case Keys.Oemtilde
                If shiftstate = 1 Then
                    asciistr = "~"
                Else
                    asciistr = "`"
                End If
            Case Keys.OemOpenBrackets
                If shiftstate = 1 Then
                    asciistr = "{"
                Else
                    asciistr = "["
                End If
            Case Keys.OemPipe
                If shiftstate = 1 Then
                    asciistr = "|"
                Else
                    asciistr = "\"
                End If
            Case Keys.OemCloseBrackets
                If shiftstate = 1 Then
                    asciistr = "}"
                Else
                    asciistr = "]"
                End If
            Case Keys.OemQuotes
                If shiftstate = 1 Then
                    asciistr = Chr(34)
                Else
                    asciistr = "'"
                End If
        End Select
        Return asciistr
    End Function


End Module
