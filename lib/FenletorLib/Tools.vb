Imports System.Collections.Generic
Imports QRCoder

Public Class Tools

    Private Shared ReadOnly Units As String() = {"", "یک", "دو", "سه", "چهار", "پنج", "شش", "هفت", "هشت", "نه"}
    Private Shared ReadOnly Teens As String() = {"ده", "یازده", "دوازده", "سیزده", "چهارده", "پانزده", "شانزده", "هفده", "هجده", "نوزده"}
    Private Shared ReadOnly Tens As String() = {"", "", "بیست", "سی", "چهل", "پنجاه", "شصت", "هفتاد", "هشتاد", "نود"}
    Private Shared ReadOnly Hundreds As String() = {"", "یکصد", "دویست", "سیصد", "چهارصد", "پانصد", "ششصد", "هفتصد", "هشتصد", "نهصد"}
    Private Shared ReadOnly Groups As String() = {"", "هزار", "میلیون", "میلیارد", "تریلیون"}

    ''' <summary>
    ''' The integer part of Amount in Persian words, e.g. 2021 → "دو هزار و بیست و یک".
    ''' A fraction is truncated; zero is "صفر" and a negative amount starts with "منفی ".
    ''' </summary>
    Public Shared Function Num2Alphabet(Amount As Decimal) As String
        Dim n As Decimal = Decimal.Truncate(Amount)
        If n = 0 Then Return "صفر"
        If n < 0 Then Return "منفی " & Num2Alphabet(-n)
        Dim parts As New List(Of String)
        Dim g As Integer = 0
        While n > 0
            Dim three As Integer = CInt(n Mod 1000)
            If three > 0 Then parts.Insert(0, (ThreeDigits(three) & " " & Groups(g)).Trim)
            n = Decimal.Truncate(n / 1000)
            g += 1
        End While
        Return String.Join(" و ", parts)
    End Function

    ' 1..999 in words, the parts joined with " و ".
    Private Shared Function ThreeDigits(n As Integer) As String
        Dim parts As New List(Of String)
        If n >= 100 Then parts.Add(Hundreds(n \ 100))
        n = n Mod 100
        If n >= 10 AndAlso n < 20 Then
            parts.Add(Teens(n - 10))
        Else
            If n >= 20 Then parts.Add(Tens(n \ 10))
            If n Mod 10 > 0 Then parts.Add(Units(n Mod 10))
        End If
        Return String.Join(" و ", parts)
    End Function

    ''' <summary>
    ''' Evaluates an arithmetic expression such as "1500*9/100+2" with DataTable.Compute.
    ''' </summary>
    Public Shared Function CalcFloat(Expression As String) As Double
        Return CDbl(New DataTable().Compute(Expression, ""))
    End Function

    Public Class [Shared]

        ''' <summary>
        ''' A QR code of Text (UTF-8 when it is not Latin-1, e.g. Persian) with a quiet zone.
        ''' </summary>
        Public Shared Function GenerateQRCode(Text As String, DarkColor As Color, LightColor As Color) As Bitmap
            Using generator As New QRCodeGenerator, data As QRCodeData = generator.CreateQrCode(Text, QRCodeGenerator.ECCLevel.M)
                Using code As New QRCode(data)
                    Return code.GetGraphic(10, DarkColor, LightColor, True)
                End Using
            End Using
        End Function

    End Class

    Public Class Tax

        ''' <summary>The invoice's tax submission kind, stored as an integer column.</summary>
        Public Enum InsStatus
            Original = 1       ' اصلی
            Correlative = 2    ' اصلاحی
            Abortive = 3       ' ابطالی
            ReturnInvoice = 4  ' برگشتی
        End Enum

    End Class

End Class
