Public Class Language

    ''' <summary>
    ''' One spelling for Arabic/Persian text: Arabic yeh and alef maksura become Persian yeh,
    ''' Arabic kaf becomes Persian keheh, and Latin and Arabic-Indic digits become Persian
    ''' digits. Nothing gives "".
    ''' </summary>
    Public Shared Function StandardText(Text As String) As String
        Dim chars As Char() = If(Text, "").ToCharArray
        For i As Integer = 0 To chars.Length - 1
            Select Case chars(i)
                Case ChrW(&H64A), ChrW(&H649) : chars(i) = ChrW(&H6CC)
                Case ChrW(&H643) : chars(i) = ChrW(&H6A9)
                Case "0"c To "9"c : chars(i) = ChrW(AscW(chars(i)) - &H30 + &H6F0)
                Case ChrW(&H660) To ChrW(&H669) : chars(i) = ChrW(AscW(chars(i)) - &H660 + &H6F0)
            End Select
        Next
        Return New String(chars)
    End Function

    ''' <summary>Turns Persian and Arabic-Indic digits into Latin 0-9. Nothing gives "".</summary>
    Public Shared Function ReversNumFromStandardText(Text As String) As String
        Dim chars As Char() = If(Text, "").ToCharArray
        For i As Integer = 0 To chars.Length - 1
            Select Case chars(i)
                Case ChrW(&H6F0) To ChrW(&H6F9) : chars(i) = ChrW(AscW(chars(i)) - &H6F0 + &H30)
                Case ChrW(&H660) To ChrW(&H669) : chars(i) = ChrW(AscW(chars(i)) - &H660 + &H30)
            End Select
        Next
        Return New String(chars)
    End Function

End Class
