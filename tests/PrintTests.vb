Imports System.Drawing.Printing
Imports AccWin.AccReports
Imports Xunit

''' <summary>
''' Printing goes through a PreviewPrintController, which under Mono still needs a valid (CUPS)
''' printer.
''' </summary>
<Collection("UI")>
Public Class PrintTests

    ''' <summary>
    ''' The preview controller keeps the printed pages in memory, so GetPreviewPageInfo counts them
    ''' without a printer.
    ''' </summary>
    Private ReadOnly Preview As New PreviewPrintController
    ''' <summary>The page selected as each page is printed.</summary>
    Private ReadOnly Printed As New List(Of Integer)

    Public Sub New()
        FreshDatabase()
        AddInvoice(1, 3)
        AddInvoice(2, 30)
    End Sub

    Private Function NewForm() As FactorPrintM
        Dim f As New FactorPrintM
        f.PrintDocument1.PrintController = Preview
        ' QueryPageSettings is raised before each page, so the selected index records which page
        ' is printed and in what order.
        AddHandler f.PrintDocument1.QueryPageSettings, Sub() Printed.Add(f.cbPageNumber.SelectedIndex)
        Return f
    End Function

    <Fact>
    Public Sub AutoPrintPrintsEveryPageInOrderAndCloses()
        Using f = NewForm()
            ' Closes the dialog only if it stays open.
            Dim guard As New Timer With {.Interval = 10000, .Enabled = True}
            ' If the dialog is still open after 10 seconds, the guard stops itself and closes the
            ' form.
            AddHandler guard.Tick, Sub()
                                       guard.Stop()
                                       f.Close()
                                   End Sub
            f.ShowDialog(LoadInvoices(1, 2), AutoPrint:=True)
            ' A guard that is still enabled shows that the form closed by itself after auto print.
            Assert.True(guard.Enabled)
            guard.Stop()
            Assert.True(Printed.Count > 2)
            ' Each page from 0 to the last is printed once, in order, and the preview holds the
            ' same number of pages.
            Assert.Equal(Enumerable.Range(0, f.cbPageNumber.Items.Count), Printed)
            Assert.Equal(Printed.Count, Preview.GetPreviewPageInfo().Length)
            ' The default layout is A4 landscape: a wide page, however it is told to the printer.
            With f.PrintDocument1.DefaultPageSettings
                ' 827 x 1169 hundredths of an inch is 210 x 297 mm.
                Assert.Equal({827, 1169}, {Math.Min(.PaperSize.Width, .PaperSize.Height), Math.Max(.PaperSize.Width, .PaperSize.Height)})
                ' The page is wide either when the Landscape flag is set on an upright size or
                ' when the size itself is wide, but not both.
                Assert.True(.Landscape Xor .PaperSize.Width > .PaperSize.Height)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub SomePagesPrintsTheirRange()
        Using f = NewForm()
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1, 2)), Sub(x)
                With x.PrintDocument1.PrinterSettings
                    ' FromPage and ToPage count from 1, so pages 2 to 3 are indexes 1 and 2.
                    .PrintRange = PrintRange.SomePages
                    .FromPage = 2
                    .ToPage = 3
                End With
                x.cbPageNumber.SelectedIndex = 1
                Dim zoom = Member(x, "ZoomRatio")
                x.PrintDocument1.Print()
                ' The zoom in use before printing is restored afterwards.
                Assert.Equal(zoom, Member(x, "ZoomRatio"))
            End Sub)
        End Using
        ' Printed is checked after the form has closed, and it holds only the selected range.
        Assert.Equal({1, 2}, Printed)
        Assert.Equal(2, Preview.GetPreviewPageInfo().Length)
    End Sub

    <Fact>
    Public Sub OtherPaperIsToldInHundredthsOfAnInch()
        Using f = NewForm()
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1)), Sub(x)
                ' A3 landscape matches no listed paper and goes as a custom size.
                SetMember(x, "Paper", New Size(420, 297))
                SetMember(x, "IsAutoPrint", True)
                x.btnPrint.PerformClick()
                With x.PrintDocument1.DefaultPageSettings.PaperSize
                    ' 297 mm is 1169 and 420 mm is 1653.5, rounded to 1654 hundredths of an inch.
                    Assert.Equal({1169, 1654}, {Math.Min(.Width, .Height), Math.Max(.Width, .Height)})
                End With
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PageButtonsStepWithinThePages()
        Using f As New FactorPrintM
            ShowAndRun(f, Function(x) x.ShowDialog(LoadInvoices(1, 2)), Sub(x)
                Dim last = x.cbPageNumber.Items.Count - 1
                ' press clicks a button a number of times and then checks where the selection
                ' ends.
                Dim press = Sub(b As ToolStripButton, times As Integer, page As Integer)
                                For i = 1 To times
                                    b.PerformClick()
                                Next
                                Assert.Equal(page, x.cbPageNumber.SelectedIndex)
                            End Sub
                press(x.btnPageNext, 1, 1)
                ' From page 1, pressing Next last times would go past the end, so the selection
                ' stops at the last page.
                press(x.btnPageNext, last, last)
                press(x.btnPagePrev, 1, last - 1)
                ' From last - 1, pressing Previous last times stops at page 0.
                press(x.btnPagePrev, last, 0)
            End Sub)
        End Using
    End Sub

End Class
