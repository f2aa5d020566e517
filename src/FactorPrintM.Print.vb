' Lays out and prints an invoice-style form: seller and buyer blocks, item rows, totals and
' signatures, on a panel the size of the paper. On load a stored definition or the defaults are
' picked, ApplyOptions reflows the blocks held on ActiveFactor, and SetPictureSize sizes and
' centres pnlPaper from the millimetre paper size and ZoomRatio. Printing matches Paper to a
' printer paper kind, then PrintPage draws one page per call and advances cbPageNumber. The
' combo's index is the page cursor shared by the dialog's choice and each printed page.
' CalculateDetailRec fits the item table's height and shrinks its columns in a fixed order until
' they fit the width.
Imports AccWinData
Imports AccWin.AccTools
Imports AccWin.AccTools.AccTypes

Partial Public Class FactorPrintM
    Inherits AccTools.BaseFormRad

    ''' <summary>
    ''' Equals 96 / 25.4, so a millimetre length times DPM gives pixels at 96 per inch;
    ''' SetPictureSize multiplies the Paper sizes by it and by ZoomRatio.
    ''' </summary>
    Const DPM As Double = 3.7795275590551185

    ''' <summary>
    ''' The order matters: the definition is chosen first, then ApplyOptions moves ActiveFactor's
    ''' blocks, and only after that are the panel size and zoom worked out from Paper.
    ''' </summary>
    Private Sub FactorPrintM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With DefineFactor False the font menu and save button come off the toolbar, leaving a
        ' preview that can only print.
        If DefineFactor = False Then
            ToolStrip1.Items.Remove(miFonts)
            ToolStrip1.Items.Remove(btnSave)
        End If
        ' LoadDefalts(1) runs when no definitions exist or when none matches the type; otherwise
        ' the first matching row gives ActiveID and the trimmed description.
        If dsDefinition.Count <= 0 Then
            LoadDefalts(1)
        Else
            ' The + is evaluated before the & appends the result to the filter text.
            Dim drs As DataRow() = dsDefinition.Select("Type=" & DefineType + DefineTypeAdd)
            If drs.Length > 0 Then
                ActiveID = CLng(drs(0)("ID"))
                FormDefinition = dsDefinition.FindByID(ActiveID).Description.Trim
            Else
                LoadDefalts(1)
            End If
        End If
        If System.Drawing.Color.FromArgb(SharedData.AppConfig.Visuals.Background.Color1) <> Color.Transparent Then BackColor = System.Drawing.Color.FromArgb(SharedData.AppConfig.Visuals.Background.Color1)
        WindowState = FormWindowState.Maximized

        ApplyOptions(FactorRow)

        SetPictureSize()
        SetAutoZoomRatio()

        WindowState = FormWindowState.Maximized
    End Sub
    ''' <summary>
    ''' Sets up the dialog's page range, picks the paper kind and orientation from Paper, then
    ''' prints straight away or after the dialog.
    ''' </summary>
    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click
        PrintDialog1.AllowCurrentPage = True
        PrintDialog1.AllowSelection = False
        PrintDialog1.AllowSomePages = True
        PrintDialog1.PrinterSettings.FromPage = 1
        PrintDialog1.PrinterSettings.MinimumPage = 1
        CalculatePages()
        ' The last page number is the sum of ForeColor and BackColor on the last AccFactor row,
        ' read after CalculatePages runs; PrintPage uses the same sum to stop. An empty AccFactor
        ' table makes the index -1 and the read fail.
        Dim MaxPage As Integer = dsMain.AccFactor(dsMain.AccFactor.Count - 1).ForeColor + dsMain.AccFactor(dsMain.AccFactor.Count - 1).BackColor
        PrintDialog1.PrinterSettings.MaximumPage = MaxPage
        PrintDialog1.PrinterSettings.ToPage = MaxPage
        PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
        Dim t As Drawing.Printing.PaperKind = Drawing.Printing.PaperKind.A4
        ' Paper is width x height in millimetres. A swapped pair means landscape. A3 is matched
        ' only in portrait, so 420 x 297 falls through to the custom size, which PaperSize takes
        ' in hundredths of an inch.
        If Paper.Width = 148 AndAlso Paper.Height = 210 Then
            t = Drawing.Printing.PaperKind.A5
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
        ElseIf Paper.Width = 210 AndAlso Paper.Height = 148 Then
            t = Drawing.Printing.PaperKind.A5
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = True
        ElseIf Paper.Width = 210 AndAlso Paper.Height = 297 Then
            t = Drawing.Printing.PaperKind.A4
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
        ElseIf Paper.Width = 297 AndAlso Paper.Height = 210 Then
            t = Drawing.Printing.PaperKind.A4
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = True
        ElseIf Paper.Width = 297 AndAlso Paper.Height = 420 Then
            t = Drawing.Printing.PaperKind.A3
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
        Else
            t = Drawing.Printing.PaperKind.Custom
            ' For example, 100 x 150 mm gives 100 / 0.254 = 393.7, rounded to 394, and 150 / 0.254
            ' = 590.6, rounded to 591.
            PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize = New Drawing.Printing.PaperSize("Custom", CInt(Paper.Width / 0.254), CInt(Paper.Height / 0.254))
            PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = False
        End If
        ' The first printer paper of the matching kind replaces the size set above. If the printer
        ' offers none, that size stays. A custom size always stays, as a printer's custom papers
        ' may be of any size (CUPS lists one of 0 x 0).
        For Each pz As Drawing.Printing.PaperSize In PrintDialog1.PrinterSettings.PaperSizes
            If pz.Kind = t AndAlso t <> Drawing.Printing.PaperKind.Custom Then
                PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize = pz
                Exit For
            End If
        Next
        ' The document prints with the page settings chosen above.
        PrintDocument1.DefaultPageSettings = PrintDialog1.PrinterSettings.DefaultPageSettings
        ' Auto print skips the dialog and uses its settings as prepared here, with no range chosen
        ' by the user.
        If IsAutoPrint Then
            PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
            PrintDocument1.Print()
        Else
            If PrintDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                ' cbPageNumber is zero-based, so the first page to print, page n, is index n - 1.
                ' CurrentPage keeps whatever page is already selected.
                Select Case PrintDocument1.PrinterSettings.PrintRange
                    Case Drawing.Printing.PrintRange.AllPages
                        If cbPageNumber.SelectedIndex <> 0 Then cbPageNumber.SelectedIndex = 0
                    Case Drawing.Printing.PrintRange.SomePages
                        If cbPageNumber.SelectedIndex <> PrintDialog1.PrinterSettings.FromPage - 1 Then cbPageNumber.SelectedIndex = PrintDialog1.PrinterSettings.FromPage - 1
                    Case Drawing.Printing.PrintRange.CurrentPage

                End Select
                PrintDocument1.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Called once per page. Each call draws with the current cbPageNumber selection and, while
    ''' more pages remain, moves the index on by one for the next call. The selection is left on the
    ''' last printed page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        DrawPage(e.Graphics, False)
        Dim MaxPage As Integer = dsMain.AccFactor(dsMain.AccFactor.Count - 1).ForeColor + dsMain.AccFactor(dsMain.AccFactor.Count - 1).BackColor
        Select Case PrintDocument1.PrinterSettings.PrintRange
            Case Drawing.Printing.PrintRange.AllPages
                ' With MaxPage 3 the indexes 0, 1 and 2 print, and at 2 the test 2 < 2 ends the
                ' job. With pages 2 to 4 the indexes 1, 2 and 3 print.
                e.HasMorePages = cbPageNumber.SelectedIndex < MaxPage - 1
            Case Drawing.Printing.PrintRange.SomePages
                e.HasMorePages = cbPageNumber.SelectedIndex < PrintDocument1.PrinterSettings.ToPage - 1
            Case Drawing.Printing.PrintRange.CurrentPage
                e.HasMorePages = False
        End Select
        If e.HasMorePages Then
            cbPageNumber.SelectedIndex += 1
        End If
    End Sub

    ''' <summary>
    ''' Repainting pnlPaper shows any positions changed on ActiveFactor.
    ''' </summary>
    Public Sub SetLocations()
        pnlPaper.Refresh()
    End Sub

    ''' <summary>
    ''' At zoom 1 an A4 page of 210 x 297 mm becomes 794 x 1123 pixels.
    ''' </summary>
    Public Sub SetPictureSize()

        pnlPaper.Width = CInt(Paper.Width * DPM * ZoomRatio)
        pnlPaper.Height = CInt(Paper.Height * DPM * ZoomRatio)

        ' The overflow test uses the form's client area, but centring uses pnlMain. The clamp to
        ' zero keeps the panel's top-left edge visible when pnlMain is narrower than the panel.
        If pnlPaper.Width > ClientSize.Width Then
            pnlPaper.Left = 0
        Else
            pnlPaper.Left = CInt((pnlMain.Width - pnlPaper.Width) / 2)
            If pnlPaper.Left <> Math.Round((pnlMain.Width - pnlPaper.Width) / 2) Then
                pnlPaper.Left = CInt((pnlMain.Width - pnlPaper.Width) / 2)
            End If
            If pnlPaper.Left < 0 Then
                pnlPaper.Left = 0
            End If
        End If
        If pnlPaper.Height > ClientSize.Height Then
            pnlPaper.Top = 0

        Else
            pnlPaper.Top = CInt((pnlMain.Height - pnlPaper.Height) / 2)
            If pnlPaper.Top <> Math.Round((pnlMain.Height - pnlPaper.Height) / 2) Then
                pnlPaper.Left = CInt((pnlMain.Width - pnlPaper.Width) / 2)
            End If
            If pnlPaper.Top < 0 Then
                pnlPaper.Top = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs only for a normal print (DefineFactor False). It lifts the buyer block when the seller
    ''' is hidden, sizes the item table, and pulls the summary up under it.
    ''' </summary>
    Private Sub ApplyOptions(FactorRow As dsFactor.AccFactorRow)

        If DefineFactor = False Then
            With ActiveFactor
                Dim sel As Integer = 0
                ' When the seller is not printed, every buyer field moves up by the seller block's
                ' height, so the buyer takes the seller's place.
                If SharedData.AppConfig.Factor.PrintSeller = False Then sel = .SellerLoc.Height
                .BuyerLoc.Y -= sel
                .BuyerTitleLblLoc.Y -= sel
                .BuyerTitleLoc.Y -= sel
                .BuyerFinancialCodeLblLoc.Y -= sel
                .BuyerFinancialCodeLoc.Y -= sel
                .BuyerAddressLblLoc.Y -= sel
                .BuyerAddressLoc.Y -= sel
                .BuyerTelLblLoc.Y -= sel
                .BuyerTelLoc.Y -= sel
                .BuyerFaxLblLoc.Y -= sel
                .BuyerFaxLoc.Y -= sel
                .BuyerEmailLblLoc.Y -= sel
                .BuyerEmailLoc.Y -= sel
                .BuyerWebLblLoc.Y -= sel
                .BuyerWebLoc.Y -= sel
                .BuyerPostiLblLoc.Y -= sel
                .BuyerPostiLoc.Y -= sel
                .BuyerShenasLblLoc.Y -= sel
                .BuyerShenasLoc.Y -= sel

                ' The item table starts under the buyer block at X 0. It gets the margin height
                ' left over after the summary, amount-in-words, description and seller-sign
                ' heights.
                .DetailLoc = .Margin
                .DetailLoc.Y = .BuyerLoc.Bottom
                .DetailLoc.X = 0
                .DetailLoc.Height = .Margin.Height - .DetailLoc.Top - .SummaryLoc.Height - .PayableAlphabetLoc.Height - .DescriptionLoc.Height - .SellerSignLoc.Height
                Dim DetailHamlInQ As Boolean
                ' Unless full-page printing is set, the table is cut down to its title plus one
                ' row per item. DetailHamlInQ adds one more row for every format except those
                ' listed as False, and for eghtesadNovin only when UseNewTax is set.
                If Not SharedData.AppConfig.Factor.PrintFullPage AndAlso DefineFactor = False Then
                    Select Case ActiveFactor.PrintFormat
                        Case PrintFormats.eghtesadNovin
                            DetailHamlInQ = SharedData.AppConfig.Factor.UseNewTax
                        Case PrintFormats.pajoohesh, PrintFormats.Qods, PrintFormats.SafeGostar
                            DetailHamlInQ = False
                        Case Else
                            DetailHamlInQ = True

                    End Select
                    ' For example, a title of 30, items of 20 and 4 rows with the extra row give
                    ' 30 + 5 * 20 = 130, which replaces a larger space such as 400.
                    .DetailLoc.Height = Math.Min(.DetailLoc.Height, .DetailTitleHeight + ((FactorRow.GetViwAccFactorDetailRows.Length + IIf(DetailHamlInQ, 1, 0)) * .ItemHeight))
                    If SharedData.AppConfig.Factor.ShowSignAllPage Then
                        .DetailLoc.Height -= .SellerSignLoc.Height
                    End If
                    ' The summary moves so its top lands one unit below the table. A summary top
                    ' of 600 and a table bottom of 280 give MoveUp 319, so the top becomes 281.
                    Dim MoveUp As Integer = .SummaryLoc.Top - .DetailLoc.Bottom - 1
                    MoveUpSummary(MoveUp)
                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' Shifts every summary and signature field up by MoveUp; a negative value moves them down.
    ''' </summary>
    Private Sub MoveUpSummary(ByVal MoveUp As Integer)
        With ActiveFactor
            .SummaryLoc.Y -= MoveUp
            .SumLblLoc.Y -= MoveUp
            .SumLoc.Y -= MoveUp
            .AvarezLblLoc.Y -= MoveUp
            .AvarezLoc.Y -= MoveUp
            .DiscontTotalLoc.Y -= MoveUp
            .DiscontTotalLblLoc.Y -= MoveUp
            .HamlLblLoc.Y -= MoveUp
            .HamlLoc.Y -= MoveUp
            .PrePayLblLoc.Y -= MoveUp
            .PrePayLoc.Y -= MoveUp
            .DiscontLblLoc.Y -= MoveUp
            .DiscontLoc.Y -= MoveUp
            .PayableLblLoc.Y -= MoveUp
            .PayableLoc.Y -= MoveUp
            .ValueSumLoc.Y -= MoveUp
            .SellTypeLblLoc.Y -= MoveUp
            .SellTypeLoc.Y -= MoveUp
            ' The amount-in-words and description items move only when they sit below the table's
            ' top. Items placed above it stay where they are.
            If .PayableAlphabetLoc.Y > .DetailLoc.Y Then
                .PayableAlphabetLoc.Y -= MoveUp
            End If

            If .DescriptionLblLoc.Y > .DetailLoc.Y Then
                .DescriptionLblLoc.Y -= MoveUp
            End If
            If .DescriptionLoc.Y > .DetailLoc.Y Then
                .DescriptionLoc.Y -= MoveUp
            End If
            .SellerSignLoc.Y -= MoveUp
            .BuyerSignLoc.Y -= MoveUp
        End With
    End Sub
    ''' <summary>
    ''' Sizes the item table for the current layout, then narrows columns so their widths fit the
    ''' table width. It uses the same extra-row rule as ApplyOptions.
    ''' </summary>
    Private Sub CalculateDetailRec(ByVal FactorRow As dsFactor.AccFactorRow)
        Dim DetailHamlInQ As Boolean
        Select Case ActiveFactor.PrintFormat
            Case PrintFormats.eghtesadNovin
                DetailHamlInQ = SharedData.AppConfig.Factor.UseNewTax
            Case PrintFormats.pajoohesh, PrintFormats.Qods, PrintFormats.SafeGostar
                DetailHamlInQ = False
            Case Else
                DetailHamlInQ = True
        End Select
        With ActiveFactor
            .DetailLoc = .Margin
            .DetailLoc.Y = .BuyerLoc.Bottom
            .DetailLoc.X = 0
            .DetailLoc.Height = .Margin.Height - .DetailLoc.Top - .SummaryLoc.Height - .PayableAlphabetLoc.Height - .DescriptionLoc.Height - .SellerSignLoc.Height
            ' Runs when the space is shorter than the title plus one item. ExtraHeight is then
            ' negative and Offset is at most -1, so every nested test holds and all five steps
            ' run. Each of the four lower sections shrinks by -Offset.
            If .DetailLoc.Height < (.DetailTitleHeight + .ItemHeight) Then
                Dim ExtraHeight As Integer = .DetailLoc.Height - .DetailTitleHeight - .ItemHeight
                Dim Offset As Double = Math.Floor(ExtraHeight / 5)
                If ExtraHeight < 1 Then
                    .DetailLoc.Height -= Offset
                    ExtraHeight += Offset
                    If ExtraHeight < 1 Then
                        .SummaryLoc.Height += Offset
                        ExtraHeight += Offset
                        If ExtraHeight < 1 Then
                            .PayableAlphabetLoc.Height += Offset
                            ExtraHeight += Offset
                            If ExtraHeight < 1 Then
                                .DescriptionLoc.Height += Offset
                                ExtraHeight += Offset
                                If ExtraHeight < 1 Then
                                    .SellerSignLoc.Height += Offset
                                    ExtraHeight += Offset
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The height is worked out again from the shrunk sections, which replaces the step
            ' above that changed the table height. With 40 of space, a title of 30 and items of
            ' 20, Offset is -2 and this gives 48.
            .DetailLoc.Height = .Margin.Height - .DetailLoc.Top - .SummaryLoc.Height - .PayableAlphabetLoc.Height - .DescriptionLoc.Height - .SellerSignLoc.Height

            ' When the amount-in-words box lies inside the summary, its height was taken away but
            ' it uses no space of its own, so the height is added back.
            If .PayableAlphabetLoc.IntersectsWith(.SummaryLoc) Then
                .DetailLoc.Height += .PayableAlphabetLoc.Height
            End If
            If Not SharedData.AppConfig.Factor.PrintFullPage AndAlso DefineFactor = False Then
                .DetailLoc.Height = Math.Min(.DetailLoc.Height, .DetailTitleHeight + ((FactorRow.GetViwAccFactorDetailRows.Length + IIf(DetailHamlInQ, 1, 0)) * .ItemHeight))
            End If
            ' Each column that would overflow is shrunk to what is left. A column that drops under
            ' 5 is set to 5 and the next column is shrunk, with the spare amount growing by 5 each
            ' level. For example, in a table 700 wide, with the other widths adding up to 570, the
            ' description becomes 700 - 575 = 125.
            If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + .NetPriceWidth + .UnitWidth + .ValueWidth + .DescriptionWidth + 5) > .DetailLoc.Width Then
                .DescriptionWidth = .DetailLoc.Width - .TotalPriceWidth - .DetailHamlWidth - .NetPriceWidth - .UnitWidth - .ValueWidth - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - .DiscontWidth - 5
            End If
            If .DescriptionWidth < 5 Then
                .DescriptionWidth = 5
                If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + .NetPriceWidth + .UnitWidth + .ValueWidth + 10) > .DetailLoc.Width Then
                    .ValueWidth = .DetailLoc.Width - .TotalPriceWidth - .DetailHamlWidth - .NetPriceWidth - .UnitWidth - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - .DiscontWidth - 10
                End If
                If .ValueWidth < 5 Then
                    .ValueWidth = 5
                    If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + .NetPriceWidth + .UnitWidth + 15) > .DetailLoc.Width Then
                        .UnitWidth = .DetailLoc.Width - .TotalPriceWidth - .DetailHamlWidth - .NetPriceWidth - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - .DiscontWidth - 15
                    End If
                    If .UnitWidth < 5 Then
                        .UnitWidth = 5
                        If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + .NetPriceWidth + 20) > .DetailLoc.Width Then
                            .NetPriceWidth = .DetailLoc.Width - .TotalPriceWidth - .DetailHamlWidth - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - .DiscontWidth - 20
                        End If
                        If .NetPriceWidth < 5 Then
                            .NetPriceWidth = 5
                            If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + 25) > .DetailLoc.Width Then
                                .TotalPriceWidth = .DetailLoc.Width - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - .DiscontWidth - 25
                            End If
                            If .TotalPriceWidth < 5 Then
                                ' When DetailHamlInQ is False the method returns here.
                                ' TotalPriceWidth keeps its computed value and the discount, tax
                                ' and grand-total columns are not changed.
                                If DetailHamlInQ = False Then Exit Sub
                                .TotalPriceWidth = 5
                                If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + 30) > .DetailLoc.Width Then
                                    .DiscontWidth = .DetailLoc.Width - .GrandTotalWidth - .MaliatAvarezWidth - .DiscontTotalWidth - 30
                                End If
                                If .DiscontWidth < 5 Then
                                    .DiscontWidth = 5
                                    If (.GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + 35) > .DetailLoc.Width Then
                                        .DiscontTotalWidth = .DetailLoc.Width - .GrandTotalWidth - .MaliatAvarezWidth - 35
                                    End If
                                    If .DiscontTotalWidth < 5 Then
                                        .DiscontTotalWidth = 5
                                        If (.GrandTotalWidth + .MaliatAvarezWidth + 40) > .DetailLoc.Width Then
                                            .MaliatAvarezWidth = .DetailLoc.Width - .GrandTotalWidth - 40
                                        End If
                                        If .MaliatAvarezWidth < 5 Then
                                            .MaliatAvarezWidth = 5
                                            If (.GrandTotalWidth + 45) > .DetailLoc.Width Then
                                                .GrandTotalWidth = .DetailLoc.Width - 45
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds zeros on the left until the text reaches Len. For example, 42 with 5 gives "00042", and
    ''' text already Len long or longer is returned unchanged. A negative number gets the zeros
    ''' before its minus sign, so -5 with 3 gives "0-5".
    ''' </summary>
    Private Function AddZero(Number As Long, Len As Integer) As String
        Dim s As String = Number.ToString
        While s.Length < Len
            s = "0" & s
        End While
        Return s
    End Function
End Class
