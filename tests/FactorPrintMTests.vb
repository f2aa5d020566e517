Imports AccWin.AccReports
Imports AccWin.AccTools
Imports AccWin.AccTools.DefinitionTools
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
                ' The page count is read from the page selector once the form has painted and laid
                ' the invoice out.
                ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(id)), Sub(x) pages.Add(x.cbPageNumber.Items.Count))
            End Using
        Next
        ' Three rows fit on one page, while thirty rows spill over onto more pages.
        Assert.Equal(1, pages(0))
        Assert.True(pages(1) > 1)
    End Sub

    <Fact>
    Public Sub LastPageOfTheSecondInvoiceHoldsItsLastRows()
        AddInvoice(1, 3)
        AddInvoice(2, 30)
        Using f As New FactorPrintM
            ' Both invoices share one dialog and one page list, so the last entry is a page of
            ' invoice 2.
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1, 2)), Sub(x)
                x.cbPageNumber.SelectedIndex = x.cbPageNumber.Items.Count - 1
                ' The page is painted again after the selection changes, because painting is what
                ' sets the detail area of ActiveFactor for that page.
                Paint(x)
                Dim a = CType(Member(x, "ActiveFactor"), FactorDefinitionType)
                ' A detail area taller than its title plus one item height holds more than one
                ' row, which here are the last rows of the thirty.
                Assert.True(a.DetailLoc.Height > a.DetailTitleHeight + a.ItemHeight)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub InvoiceWithoutRowsDrawsWithUnitsInTitles()
        AddInvoice(4, 0)
        SharedData.AppConfig.Factor.Use2Unit = True
        SharedData.AppConfig.Factor.UniqueUnit = True
        Using f As New FactorPrintM
            ' Painting must be back to False after the forced paint, even with no rows and with
            ' both unit options on.
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(4)), Sub(x) Assert.False(CBool(Member(x, "Painting"))))
        End Using
    End Sub

    <Fact>
    Public Sub FieldsWithoutTextDrawNothing()
        AddInvoice(1, 1)
        ' The 100 x 100 bitmap only supplies a Graphics object to draw on.
        Using f As New FactorPrintM, bmp As New Bitmap(100, 100), gr = Graphics.FromImage(bmp)
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1)), Sub(x)
                Dim font = CType(Member(x, "ActiveFactor"), FactorDefinitionType).ValueFont, r As New Rectangle(0, 0, 20, 5)
                ' Each drawing method returns True when it is given Nothing as its text.
                Assert.True(x.DrawText(gr, False, font, r, Nothing))
                Assert.True(x.DrawText45(gr, False, font, r, Nothing))
                Assert.True(x.DrawTextWithRec(gr, False, font, r, Nothing, Nothing, 5))
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub LayoutTextIsReadAndWrittenBack()
        AddInvoice(1, 3)
        Using f As New FactorPrintM
            ShowAndRun(f, Function(x) x.ShowDialog(Nothing, True), Sub(x)
                Dim text = CStr(Member(x, "FormDefinition"))
                ' In design mode the definition text begins with the first default layout.
                Assert.StartsWith(CType(Member(x, "DefaultDef"), String())(0), text)
                ' Writing the text back unchanged must give the same text when it is read again.
                SetMember(x, "FormDefinition", text)
                Assert.Equal(text, Member(x, "FormDefinition"))
                ' An older text holds only the first fields: TitleLoc moves, the rest stay.
                Dim parts = text.Split(","c)
                ' Field 3 holds the title box as X;Y;W;H.
                parts(3) = "90;2;103;8"
                ' Take(5) keeps fields 0 to 4, and the trailing comma ends the short text.
                SetMember(x, "FormDefinition", String.Join(",", parts.Take(5)) & ",")
                Assert.Equal(New Rectangle(90, 2, 103, 8), CType(Member(x, "ActiveFactor"), FactorDefinitionType).TitleLoc)
                ' The text read back is the full original with only field 3 changed.
                Assert.Equal(String.Join(",", parts), Member(x, "FormDefinition"))
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub CaptionAndDocumentNameFollowTheInvoiceType()
        AddInvoice(3, 1, AccTypes.FactorType.PreFactor)
        Using f As New FactorPrintM
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(3)), Sub(x)
                ' The caption and the document name both follow the invoice type, and the document
                ' name ends with the number 1000 + 3 = 1003.
                Assert.Equal("چاپ پیش فاکتور", x.Text)
                Assert.Equal("پیش فاکتور1003", x.PrintDocument1.DocumentName)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DesignWithoutAnInvoiceOfTheTypeCancels()
        AddInvoice(3, 1, AccTypes.FactorType.PreFactor)
        ' The timer closes any message box that the form opens while it gives up.
        Dim shown = False, boxes = CloseBoxes()
        Using f As New FactorPrintM
            ' Only a PreFactor exists, so designing a ProFactor returns Cancel before Shown fires,
            ' and the test body does not run.
            Assert.Equal(DialogResult.Cancel, ShowAndRun(f, Function(x) x.ShowDialog(Nothing, True, AccTypes.FactorType.ProFactor), Sub(x) shown = True))
        End Using
        boxes.Stop()
        Assert.False(shown)
    End Sub

    <Fact>
    Public Sub TaxStatusAndFormNumbersComeFromTheirTables()
        AddInvoice(1, 1)
        AddInvoice(2, 1)
        ' IrID points to invoice 2, whose number is 1000 + 2 = 1002.
        Exec("Update AccFactor set IrID=2 where ID=1")
        ' Invoice 1 has one accepted and one failed send, and the status text is built from both
        ' rows.
        Exec("Insert into TaxSend (ID, FactorID, Success, Status) values (1, 1, 1, 'پذیرفته'), (2, 1, 0, 'تکراری')")
        Exec("Insert into Warehouse (ID, Number, FactorID) values (5, 77, 1)")
        ' Both options must be on for the tax status and the form numbers to be filled.
        SharedData.AppConfig.Factor.PrintTaxs = True
        SharedData.AppConfig.Factor.PrintFormNums = True
        Using f As New FactorPrintM
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1)), Sub(x)
                Assert.Equal("ثبت موفق در مودیان(تکراری)", Member(x, "TaxStatus"))
                Assert.Equal(1002L, Member(x, "IrNumber"))
                Assert.Equal("77", Member(x, "CreatedTo"))
                ' A row that does not say whether it came from a warehouse has no warehouse number.
                CType(Member(x, "dsMain"), AccWinData.dsFactor).AccFactor(0)("FromWarehouse") = DBNull.Value
                ' The page is refreshed so that the repaint reads the changed row again.
                CType(Member(x, "pnlPaper"), Control).Refresh()
                Assert.Equal("ندارد", Member(x, "CreatedFrom"))
            End Sub)
        End Using
    End Sub

End Class
