' Checks that PersianDate.Value writes one fixed date in the Shamsi or Gregorian calendar, with
' year-first or day-first order, a full or two-digit year, and a chosen separator.
Imports AccWin.AccTools
Imports Xunit

Public Class PersianDateTests

    ' 2024-03-24 is 1403/01/05.
    <Theory>
    <InlineData(True, False, False, "/", "1403/01/05")>
    <InlineData(True, False, True, "/", "03/01/05")>
    <InlineData(True, True, False, "-", "05-01-1403")>
    <InlineData(False, False, False, "/", "2024/03/24")>
    Public Sub Value(Shamsi As Boolean, Reverse As Boolean, ShortYear As Boolean, Separator As String, Expected As String)
        ' ShortYear turns 1403 into 03, and Reverse puts the day first.
        Assert.Equal(Expected, New PersianDate(#3/24/2024#).Value(Shamsi, Reverse, ShortYear, Separator))
    End Sub

End Class
