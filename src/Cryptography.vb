''' <summary>
''' Checks a 20-character serial by recomputing a check value from sixteen of its characters and
''' comparing it with the remaining four. Dashes and spaces are stripped and the text upper-cased
''' first, so grouped or lower-case input is accepted. Asc36 turns each character into a number from
''' 0 to 35 before the arithmetic.
''' </summary>
Public Structure Cryptography
    Private _serial As String

    Public Function isSerialValid(ByVal serial As String) As Boolean
        serial = serial.Replace("-", "")
        serial = serial.Replace(" ", "")
        If serial.Length <> 20 Then
            Return False
        End If

        serial = serial.ToUpper

        Dim bytes(19) As Integer
        Dim controlCode As String
        Dim controlNumber As Integer

        For i As Integer = 0 To 19
            If Not Char.IsLetterOrDigit(serial.Chars(i)) Then
                Return False
            End If
            bytes(i) = Asc36(serial.Chars(i))
        Next

        ' Uses every position except 3, 8, 13 and 18, which hold the check code. With inputs at
        ' most 35 the magnitude stays near 27 million, well inside Integer.
        controlNumber = ((bytes(0) + bytes(2) + bytes(4)) * bytes(16) - (bytes(5) + bytes(7) + bytes(9)) * bytes(11) + (bytes(10) + bytes(12) + bytes(14)) * bytes(6)) * (bytes(15) + bytes(17) + bytes(19)) * bytes(1)
        ' The check characters are read in reverse position order.
        controlCode = serial.Chars(18) & serial.Chars(13) & serial.Chars(8) & serial.Chars(3)
        ' The prefix guarantees at least four hex digits: a controlNumber of 0 gives "32480", kept
        ' as "2480". A negative value gives eight two's-complement digits, so -1 ends in "FFFF".
        Dim hexControl As String = "3248" & Hex(controlNumber)
        hexControl = hexControl.ToUpper.Substring(hexControl.Length - 4)

        Return hexControl = controlCode
    End Function

    ''' <summary>
    ''' Letters A–Z map to 0–25 and digits to 26–35, so 'C' gives 2 and '7' gives 55-48+26 = 33.
    ''' Characters outside these ranges map to 10.
    ''' </summary>
    Private Function Asc36(ByVal ch As Char) As Integer
        ch = Char.ToUpper(ch)
        Dim char_as_int As Integer = Asc(ch)
        If char_as_int >= 48 AndAlso char_as_int <= 57 Then
            Return char_as_int - 48 + 26
        ElseIf char_as_int >= 65 AndAlso char_as_int <= 90 Then
            Return char_as_int - 65
        Else
            Return 10
        End If
    End Function

End Structure
