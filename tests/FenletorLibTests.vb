Imports FenletorLib
Imports Xunit

Public Class FenletorLibTests

    ''' <summary>
    ''' Attribute arguments cannot be Decimal, so the amounts arrive as Double and are converted
    ''' with CDec.
    ''' </summary>
    <Theory>
    <InlineData(0, "صفر")>
    <InlineData(2021, "دو هزار و بیست و یک")>
    <InlineData(3500017, "سه میلیون و پانصد هزار و هفده")>
    <InlineData(-115.7, "منفی یکصد و پانزده")>
    Public Sub Num2Alphabet(Amount As Double, Expected As String)
        Assert.Equal(Expected, Tools.Num2Alphabet(CDec(Amount)))
    End Sub

    <Fact>
    Public Sub CalcFloatKeepsPrecedence()
        ' Multiplication and division come first: 7 * 3 / 2 = 10.5, plus 1 gives 11.5. Working
        ' left to right would give 12.
        Assert.Equal(11.5, Tools.CalcFloat("1+7*3/2"))
    End Sub

    <Fact>
    Public Sub GenerateQRCodeIsSquare()
        ' The Bitmap is disposed by Using. The test checks only that it is non-empty and square.
        Using bmp As Bitmap = Tools.Shared.GenerateQRCode("فاکتور ۱۲", Color.Black, Color.White)
            Assert.True(bmp.Width > 0 AndAlso bmp.Width = bmp.Height)
        End Using
    End Sub

End Class
