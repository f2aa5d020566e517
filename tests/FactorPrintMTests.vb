Imports AccWin.AccReports
Imports AccWin.AccTools
Imports Xunit

<Collection("UI")>
Public Class FactorPrintMTests

    Public Sub New()
        FreshDatabase()
    End Sub

    <Fact>
    Public Sub ShortInvoiceHasOnePageAndLongOneSeveral()
        AddInvoice(1, 3)
        AddInvoice(2, 30)
        Dim pages As New List(Of Integer)
        For Each id In {1, 2}
            Using f As New FactorPrintM
                ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(id)), Sub(x) pages.Add(x.cbPageNumber.Items.Count))
            End Using
        Next
        Assert.Equal(1, pages(0))
        Assert.True(pages(1) > 1)
    End Sub

End Class
