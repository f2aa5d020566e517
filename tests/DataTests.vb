Imports AccData
Imports AccWin.AccTools
Imports Xunit

''' <summary>
''' Classes in the xUnit "UI" collection run one after another, not in parallel, because they all
''' rebuild the same test.db and replace SharedData.AppConfig.
''' </summary>
<Collection("UI")>
Public Class DataTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each fact starts on a freshly built database
    ''' with default settings.
    ''' </summary>
    Public Sub New()
        FreshDatabase()
    End Sub

    <Fact>
    Public Sub FactorFindsInvoicesByTypeAndNumber()
        Using f As New Factor
            ' Before any invoice exists, GetFirstID gives 0 and GetIDByNumber gives a negative
            ' value, so a miss is read by sign.
            Assert.Equal(0L, f.GetFirstID(AccTypes.FactorType.ProFactor))
            Assert.True(f.GetIDByNumber(1007, AccTypes.FactorType.ProFactor) < 0)
            AddInvoice(7, 2)
            AddInvoice(9, 1, AccTypes.FactorType.PreFactor)
            ' AddInvoice numbers each invoice 1000 + ID, so invoice 9 is found as 1009 under its
            ' own type and is not found under the other type.
            Assert.Equal(7L, f.GetFirstID(AccTypes.FactorType.ProFactor))
            Assert.Equal(9L, f.GetIDByNumber(1009, AccTypes.FactorType.PreFactor))
            Assert.True(f.GetIDByNumber(1009, AccTypes.FactorType.ProFactor) < 0)
        End Using
    End Sub

    <Fact>
    Public Sub ViewComputesTheRowAmounts()
        AddInvoice(7, 2)
        Dim row = LoadInvoices(7)(0)
        Dim details = row.GetViwAccFactorDetailRows()
        Assert.Equal(2, details.Length)
        ' The keys 1, 1, 7, 0 are the total, control and detail IDs that AddInvoice gives the
        ' buyer account of invoice 7.
        Assert.Equal("خریدار 7", SharedData.FindAccListRow(1, 1, 7, 0, False, False).Title)
        ' 2 x 1000, less 100 discount, plus 10% tax and duties.
        Assert.Equal({2000D, 1900D, 190D, 2090D}, {details(0).TotalPrice, details(0).DiscontTotal, details(0).MaliatAvarez, details(0).GrandTotal})
        ' AddInvoice writes no Description, and the loaded row reads it back as an empty string.
        Assert.Equal(String.Empty, row.Description)
    End Sub

    <Fact>
    Public Sub SettingsSurviveSaveAndNew()
        Dim config As New AccConfigurationValues
        config.Factor.SellerName = "فروشگاه آزمون"
        config.Factor.ShowWatermakText(2) = True
        config.Save(0)
        Dim read As New AccConfigurationValues
        ' The file is deleted only after read has been constructed, so read already holds the
        ' saved values and the last new instance falls back to the default price unit.
        IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AccConfig.xml"))
        Assert.Equal("فروشگاه آزمون", read.Factor.SellerName)
        Assert.True(read.Factor.ShowWatermakText(2))
        Assert.Equal("ریال", New AccConfigurationValues().Company.PriceUnit)
    End Sub

End Class
