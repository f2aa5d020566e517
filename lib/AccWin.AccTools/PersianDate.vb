Imports System.Globalization

Public Class PersianDate

    Private ReadOnly _Date As Date

    Public Sub New(Value As Date)
        _Date = Value
    End Sub

    ''' <summary>
    ''' The date as year, month, day (two-digit month and day) joined by Separator: the Persian
    ''' (solar hijri) date when Shamsi, else the Gregorian one. ShortYear keeps the last two
    ''' digits of the year and Reverse puts the day first, e.g. "1402/12/29" or "29-12-02".
    ''' </summary>
    Public Function Value(Shamsi As Boolean, Reverse As Boolean, ShortYear As Boolean, Separator As String) As String
        Dim y As Integer = _Date.Year
        Dim m As Integer = _Date.Month
        Dim d As Integer = _Date.Day
        If Shamsi Then
            Dim pc As New PersianCalendar
            y = pc.GetYear(_Date)
            m = pc.GetMonth(_Date)
            d = pc.GetDayOfMonth(_Date)
        End If
        Dim parts As String() = {If(ShortYear, (y Mod 100).ToString("00"), y.ToString), m.ToString("00"), d.ToString("00")}
        If Reverse Then Array.Reverse(parts)
        Return String.Join(Separator, parts)
    End Function

End Class
