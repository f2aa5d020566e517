Imports AccWin.AccTools
Imports Xunit

Public Class LanguageTests

    <Fact>
    Public Sub StandardTextUnifiesLettersAndDigits()
        ' Arabic letter forms and Latin or Arabic-Indic digits come out in one standard form, and
        ' the guillemets are left as they are.
        Assert.Equal("«تاریخ» کی ۱۲", Language.StandardText("«تاريخ» كى 1٢"))
    End Sub

    <Fact>
    Public Sub ReversNumGivesLatinDigits()
        ' Both the standardised digits and an Arabic-Indic digit are turned back into Latin
        ' digits.
        Assert.Equal("123", Language.ReversNumFromStandardText(Language.StandardText("12") & "٣"))
    End Sub

End Class
