' Lets the user adjust a printable invoice layout on screen and manage where that layout comes
' from. A left-button drag on the paper panel is turned into paper units, and the selected layout
' element, or a whole group of elements, is shifted by that amount. Menus rebuild their lists of
' layout definitions each time they open, either from the definition rows in dsDefinition or from
' the .pdef files in DefFilePath. The layout text lives in FormDefinition and can be saved to or
' loaded from those files. Any change to the layout, and loading a chosen sample invoice, ends
' with SetLocations so the preview is drawn again, and ApplyOptions runs first where a new
' definition or row is taken in.
Imports System.Drawing.Printing
Imports System.IO
Imports System.ComponentModel
Imports FenletorLib
Imports AccWin.AccTools
Imports System.Math
Imports System.Drawing.Text
Imports AccWinData

Partial Public Class FactorPrintM
    Inherits BaseFormRad


    ''' <summary>
    ''' Ends a drag. The pixel distance from MouseDownStart to the release point is divided by DPM
    ''' and then by ZoomRatio to get paper units. For example, start X 300, release X 260, DPM 4 and
    ''' ZoomRatio 1 give (300-260)/4/1 = 10, so NewLoc.X is 10. NewLoc is start minus end, the
    ''' opposite sign of the delta shown in the status bar.
    ''' </summary>
    Private Sub pnlPaper_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPaper.MouseUp
        ' An X of zero in MouseDownStart is taken to mean no drag is in progress.
        If MouseDownStart.X = 0 Then Exit Sub
        ' A release with any button other than the left cancels the drag. The start is cleared and
        ' SetLocations redraws the current positions.
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            MouseDownStart.X = 0
            SetLocations()
        ElseIf e.Clicks <= 1 Then
            ' Shows the raw pixel movement as end minus start, before it is converted to paper
            ' units.
            tspInfo.Text = "X:" & (e.Location.X - MouseDownStart.X).ToString() & "   Y:" & (e.Location.Y - MouseDownStart.Y).ToString()
            ' CInt rounds to the nearest integer, with halves going to the even number. A quotient
            ' of 2.5 becomes 2 and 0.4 becomes 0.
            Dim NewLoc As New Point(CInt((MouseDownStart.X - e.Location.X) / DPM / ZoomRatio),
                                    CInt((MouseDownStart.Y - e.Location.Y) / DPM / ZoomRatio))
            ' Returns before the start point is cleared when the movement rounds to zero in both
            ' axes. A later release is then still measured from the same start.
            If NewLoc.X = 0 And NewLoc.Y = 0 Then Exit Sub
            MouseDownStart.X = 0
            MouseDownStart.Y = 0
            ' The start is already cleared at this point, so in the designer the drag simply ends
            ' without touching any layout data.
            If DesignMode Then Exit Sub    'When open form in designer
            If ActiveItem = ActiveItems.None Then Exit Sub
            ' Maps the selected element to the location fields of ActiveFactor that it controls.
            ' Group entries move every member by the same NewLoc, so the members keep their
            ' relative positions.
            Select Case ActiveItem
                ' Selecting the buyer block moves all 20 buyer fields and labels together,
                ' including the signature position.
                Case ActiveItems.Buyer
                    MoveLocation(ActiveFactor.BuyerLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerAddressLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerAddressLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerEmailLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerEmailLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerFaxLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerFaxLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerFinancialCodeLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerFinancialCodeLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerSignLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerTelLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerTelLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerTitleLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerTitleLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerWebLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerWebLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerShenasLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerShenasLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerPostiLoc, NewLoc)
                    MoveLocation(ActiveFactor.BuyerPostiLblLoc, NewLoc)
                Case ActiveItems.BuyerAddress
                    MoveLocation(ActiveFactor.BuyerAddressLoc, NewLoc)
                Case ActiveItems.BuyerAddressLbl
                    MoveLocation(ActiveFactor.BuyerAddressLblLoc, NewLoc)
                Case ActiveItems.BuyerEmail
                    MoveLocation(ActiveFactor.BuyerEmailLoc, NewLoc)
                Case ActiveItems.BuyerEmailLbl
                    MoveLocation(ActiveFactor.BuyerEmailLblLoc, NewLoc)
                Case ActiveItems.BuyerFax
                    MoveLocation(ActiveFactor.BuyerFaxLoc, NewLoc)
                Case ActiveItems.BuyerFaxLbl
                    MoveLocation(ActiveFactor.BuyerFaxLblLoc, NewLoc)
                Case ActiveItems.BuyerFinancialCode
                    MoveLocation(ActiveFactor.BuyerFinancialCodeLoc, NewLoc)
                Case ActiveItems.BuyerFinancialCodeLbl
                    MoveLocation(ActiveFactor.BuyerFinancialCodeLblLoc, NewLoc)
                Case ActiveItems.BuyerSign
                    MoveLocation(ActiveFactor.BuyerSignLoc, NewLoc)
                Case ActiveItems.BuyerTel
                    MoveLocation(ActiveFactor.BuyerTelLoc, NewLoc)
                Case ActiveItems.BuyerTelLbl
                    MoveLocation(ActiveFactor.BuyerTelLblLoc, NewLoc)
                Case ActiveItems.BuyerTitle
                    MoveLocation(ActiveFactor.BuyerTitleLoc, NewLoc)
                Case ActiveItems.BuyerTitleLbl
                    MoveLocation(ActiveFactor.BuyerTitleLblLoc, NewLoc)
                Case ActiveItems.BuyerWeb
                    MoveLocation(ActiveFactor.BuyerWebLoc, NewLoc)
                Case ActiveItems.BuyerWebLbl
                    MoveLocation(ActiveFactor.BuyerWebLblLoc, NewLoc)
                Case ActiveItems.BuyerShenas
                    MoveLocation(ActiveFactor.BuyerShenasLoc, NewLoc)
                Case ActiveItems.BuyerShenasLbl
                    MoveLocation(ActiveFactor.BuyerShenasLblLoc, NewLoc)
                Case ActiveItems.BuyerPosti
                    MoveLocation(ActiveFactor.BuyerPostiLoc, NewLoc)
                Case ActiveItems.BuyerPostiLbl
                    MoveLocation(ActiveFactor.BuyerPostiLblLoc, NewLoc)

                Case ActiveItems.DateOf
                    MoveLocation(ActiveFactor.DateLoc, NewLoc)
                Case ActiveItems.DateOfLbl
                    MoveLocation(ActiveFactor.DateLblLoc, NewLoc)
                Case ActiveItems.Description
                    MoveLocation(ActiveFactor.DescriptionLoc, NewLoc)
                Case ActiveItems.DescriptionLbl
                    MoveLocation(ActiveFactor.DescriptionLblLoc, NewLoc)
                Case ActiveItems.DescriptionLine
                    ' Column-width entries take only the horizontal part of the drag. Vertical
                    ' movement is ignored for them.
                    MoveLocation(ActiveFactor.DescriptionWidth, NewLoc.X)
                Case ActiveItems.DetailTitleHeight
                    ' Height entries such as this one, and ItemHeight further down, take only the
                    ' vertical part of the drag.
                    MoveLocation(ActiveFactor.DetailTitleHeight, NewLoc.Y)
                Case ActiveItems.Avarez
                    MoveLocation(ActiveFactor.AvarezLoc, NewLoc)
                Case ActiveItems.AvarezLbl
                    MoveLocation(ActiveFactor.AvarezLblLoc, NewLoc)
                Case ActiveItems.Haml
                    MoveLocation(ActiveFactor.HamlLoc, NewLoc)
                Case ActiveItems.HamlLbl
                    MoveLocation(ActiveFactor.HamlLblLoc, NewLoc)
                Case ActiveItems.PrePay
                    MoveLocation(ActiveFactor.PrePayLoc, NewLoc)
                Case ActiveItems.PrePayLbl
                    MoveLocation(ActiveFactor.PrePayLblLoc, NewLoc)
                Case ActiveItems.Discont
                    MoveLocation(ActiveFactor.DiscontLoc, NewLoc)
                Case ActiveItems.DiscontLbl
                    MoveLocation(ActiveFactor.DiscontLblLoc, NewLoc)
                Case ActiveItems.DiscontTotal
                    MoveLocation(ActiveFactor.DiscontTotalLoc, NewLoc)
                Case ActiveItems.DiscontTotalLbl
                    MoveLocation(ActiveFactor.DiscontTotalLblLoc, NewLoc)
                Case ActiveItems.ItemHeight
                    MoveLocation(ActiveFactor.ItemHeight, NewLoc.Y)
                Case ActiveItems.Logo
                    MoveLocation(ActiveFactor.LogoLoc, NewLoc)
                Case ActiveItems.Margin
                    ' The margin is moved by the full point, so both of its offsets change at
                    ' once.
                    MoveLocation(ActiveFactor.Margin, NewLoc)
                Case ActiveItems.NetPriceLine
                    MoveLocation(ActiveFactor.NetPriceWidth, NewLoc.X)
                Case ActiveItems.ZowjKolLine
                    MoveLocation(ActiveFactor.ZowjKolWidth, NewLoc.X)
                Case ActiveItems.ZowjInUnitLine
                    MoveLocation(ActiveFactor.ZowjInUnitLineWidth, NewLoc.X)
                Case ActiveItems.WidthLine
                    MoveLocation(ActiveFactor.WidthWidth, NewLoc.X)
                Case ActiveItems.LenghtLine
                    MoveLocation(ActiveFactor.LenghtWidth, NewLoc.X)
                Case ActiveItems.HeighLine
                    MoveLocation(ActiveFactor.HeighWidth, NewLoc.X)
                Case ActiveItems.Number
                    MoveLocation(ActiveFactor.NumberLoc, NewLoc)
                Case ActiveItems.NumberLbl
                    MoveLocation(ActiveFactor.NumberLblLoc, NewLoc)

                Case ActiveItems.TaxStatusLbl
                    MoveLocation(ActiveFactor.TaxStatusLblLoc, NewLoc)
                Case ActiveItems.TaxStatus
                    MoveLocation(ActiveFactor.TaxStatusLoc, NewLoc)
                Case ActiveItems.TaxidLbl
                    MoveLocation(ActiveFactor.TaxidLblLoc, NewLoc)
                Case ActiveItems.Taxid
                    MoveLocation(ActiveFactor.TaxidLoc, NewLoc)
                Case ActiveItems.IrTaxidLbl
                    MoveLocation(ActiveFactor.IrTaxidLblLoc, NewLoc)
                Case ActiveItems.IrTaxid
                    MoveLocation(ActiveFactor.IrTaxidLoc, NewLoc)
                Case ActiveItems.IrTaxNumLbl
                    MoveLocation(ActiveFactor.IrTaxNumLblLoc, NewLoc)
                Case ActiveItems.IrTaxNum
                    MoveLocation(ActiveFactor.IrTaxNumLoc, NewLoc)
                Case ActiveItems.TaxRefLbl
                    MoveLocation(ActiveFactor.TaxRefLblLoc, NewLoc)
                Case ActiveItems.TaxRef
                    MoveLocation(ActiveFactor.TaxRefLoc, NewLoc)
                Case ActiveItems.TaxFormTypeLbl
                    MoveLocation(ActiveFactor.TaxFormTypeLblLoc, NewLoc)
                Case ActiveItems.TaxFormType
                    MoveLocation(ActiveFactor.TaxFormTypeLoc, NewLoc)
                Case ActiveItems.TolidAzLbl
                    MoveLocation(ActiveFactor.TolidAzLblLoc, NewLoc)
                Case ActiveItems.TolidAz
                    MoveLocation(ActiveFactor.TolidAzLoc, NewLoc)
                Case ActiveItems.TolidLbl
                    MoveLocation(ActiveFactor.TolidLblLoc, NewLoc)
                Case ActiveItems.Tolid
                    MoveLocation(ActiveFactor.TolidLoc, NewLoc)


                Case ActiveItems.Payable
                    MoveLocation(ActiveFactor.PayableLoc, NewLoc)
                Case ActiveItems.PayableAlphabet
                    MoveLocation(ActiveFactor.PayableAlphabetLoc, NewLoc)
                Case ActiveItems.PayableLbl
                    MoveLocation(ActiveFactor.PayableLblLoc, NewLoc)

                ' Selecting the seller block moves all 20 seller fields and labels together,
                ' mirroring the buyer case.
                Case ActiveItems.Seller
                    MoveLocation(ActiveFactor.SellerLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerAddressLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerAddressLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerEmailLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerEmailLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerFaxLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerFaxLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerFinancialCodeLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerFinancialCodeLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerSignLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerTelLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerTelLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerTitleLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerTitleLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerWebLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerWebLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerShenasLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerShenasLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerPostiLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellerPostiLblLoc, NewLoc)
                Case ActiveItems.SellerAddress
                    MoveLocation(ActiveFactor.SellerAddressLoc, NewLoc)
                Case ActiveItems.SellerAddressLbl
                    MoveLocation(ActiveFactor.SellerAddressLblLoc, NewLoc)
                Case ActiveItems.SellerEmail
                    MoveLocation(ActiveFactor.SellerEmailLoc, NewLoc)
                Case ActiveItems.SellerEmailLbl
                    MoveLocation(ActiveFactor.SellerEmailLblLoc, NewLoc)
                Case ActiveItems.SellerFax
                    MoveLocation(ActiveFactor.SellerFaxLoc, NewLoc)
                Case ActiveItems.SellerFaxLbl
                    MoveLocation(ActiveFactor.SellerFaxLblLoc, NewLoc)
                Case ActiveItems.SellerFinancialCode
                    MoveLocation(ActiveFactor.SellerFinancialCodeLoc, NewLoc)
                Case ActiveItems.SellerFinancialCodeLbl
                    MoveLocation(ActiveFactor.SellerFinancialCodeLblLoc, NewLoc)
                Case ActiveItems.SellerSign
                    MoveLocation(ActiveFactor.SellerSignLoc, NewLoc)
                Case ActiveItems.SellerTel
                    MoveLocation(ActiveFactor.SellerTelLoc, NewLoc)
                Case ActiveItems.SellerTelLbl
                    MoveLocation(ActiveFactor.SellerTelLblLoc, NewLoc)
                Case ActiveItems.SellerTitlelbl
                    MoveLocation(ActiveFactor.SellerTitleLblLoc, NewLoc)
                Case ActiveItems.SellerTitle
                    MoveLocation(ActiveFactor.SellerTitleLoc, NewLoc)
                Case ActiveItems.SellerWeb
                    MoveLocation(ActiveFactor.SellerWebLoc, NewLoc)
                Case ActiveItems.SellerWebLbl
                    MoveLocation(ActiveFactor.SellerWebLblLoc, NewLoc)
                Case ActiveItems.SellerShenas
                    MoveLocation(ActiveFactor.SellerShenasLoc, NewLoc)
                Case ActiveItems.SellerShenasLbl
                    MoveLocation(ActiveFactor.SellerShenasLblLoc, NewLoc)
                Case ActiveItems.SellerPosti
                    MoveLocation(ActiveFactor.SellerPostiLoc, NewLoc)
                Case ActiveItems.SellerPostiLbl
                    MoveLocation(ActiveFactor.SellerPostiLblLoc, NewLoc)

                Case ActiveItems.SellType
                    MoveLocation(ActiveFactor.SellTypeLoc, NewLoc)
                Case ActiveItems.ValueSum
                    MoveLocation(ActiveFactor.ValueSumLoc, NewLoc)
                Case ActiveItems.SellTypeLbl
                    MoveLocation(ActiveFactor.SellTypeLblLoc, NewLoc)
                Case ActiveItems.Sum
                    MoveLocation(ActiveFactor.SumLoc, NewLoc)
                Case ActiveItems.SumLbl
                    MoveLocation(ActiveFactor.SumLblLoc, NewLoc)
                Case ActiveItems.SumLine
                    MoveLocation(ActiveFactor.SumWidth, NewLoc.X)
                ' The summary block moves SummaryLoc together with the sum, payable, avarez, haml,
                ' prepay, discount, value-sum, sell-type and total-discount fields and labels, 18
                ' locations in all.
                Case ActiveItems.Summary
                    MoveLocation(ActiveFactor.SummaryLoc, NewLoc)
                    MoveLocation(ActiveFactor.SumLoc, NewLoc)
                    MoveLocation(ActiveFactor.SumLblLoc, NewLoc)

                    MoveLocation(ActiveFactor.PayableLoc, NewLoc)
                    MoveLocation(ActiveFactor.PayableLblLoc, NewLoc)

                    MoveLocation(ActiveFactor.AvarezLoc, NewLoc)
                    MoveLocation(ActiveFactor.AvarezLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.HamlLoc, NewLoc)
                    MoveLocation(ActiveFactor.HamlLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.PrePayLoc, NewLoc)
                    MoveLocation(ActiveFactor.PrePayLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.DiscontLoc, NewLoc)
                    MoveLocation(ActiveFactor.DiscontLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.ValueSumLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellTypeLoc, NewLoc)
                    MoveLocation(ActiveFactor.SellTypeLblLoc, NewLoc)
                    MoveLocation(ActiveFactor.DiscontTotalLoc, NewLoc)
                    MoveLocation(ActiveFactor.DiscontTotalLblLoc, NewLoc)
                Case ActiveItems.Title
                    MoveLocation(ActiveFactor.TitleLoc, NewLoc)

                Case ActiveItems.GrandTotalLine
                    MoveLocation(ActiveFactor.GrandTotalWidth, NewLoc.X)
                Case ActiveItems.MaliatAvarezLine
                    MoveLocation(ActiveFactor.MaliatAvarezWidth, NewLoc.X)
                Case ActiveItems.DiscontTotalLine
                    MoveLocation(ActiveFactor.DiscontTotalWidth, NewLoc.X)
                Case ActiveItems.DiscontLine
                    MoveLocation(ActiveFactor.DiscontWidth, NewLoc.X)
                Case ActiveItems.TotalPriceLine
                    MoveLocation(ActiveFactor.TotalPriceWidth, NewLoc.X)
                Case ActiveItems.UnitLine
                    MoveLocation(ActiveFactor.UnitWidth, NewLoc.X)
                Case ActiveItems.ValueLine
                    MoveLocation(ActiveFactor.ValueWidth, NewLoc.X)
            End Select
            ' Redraws the preview from the updated locations. This runs even when the selected
            ' item matches none of the cases.
            SetLocations()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the zoom ratio so the whole page fits. That ratio also feeds the pixel-to-paper
    ''' conversion in pnlPaper_MouseUp.
    ''' </summary>
    Private Sub miFullPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miFullPage.Click
        SetAutoZoomRatio()
    End Sub

#Region "   Preview Scroll Handler"


    ''' <summary>
    ''' Only writes the scroll event values to the status strip. The layout is not changed here.
    ''' </summary>
    Private Sub pnlMain_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles pnlMain.Scroll
        tspInfo.Text = " NewValue:" & e.NewValue.ToString() & " OldValue:" & e.OldValue.ToString() &
            " Type:" & e.Type.ToString() & " Orientation:" & e.ScrollOrientation.ToString()
    End Sub

#End Region

    ''' <summary>
    ''' Handler wired up dynamically by miOptions_DropDownOpening. The item's Tag holds the
    ''' definition row ID. The row's trimmed Description becomes the layout text, then ApplyOptions
    ''' rebuilds the settings for the current row before SetLocations redraws.
    ''' </summary>
    Private Sub miNewDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Index As Int64 = CLng(DirectCast(sender, ToolStripMenuItem).Tag)
        FormDefinition = dsDefinition.FindByID(Index).Description.Trim()
        ApplyOptions(FactorRow)
        SetLocations()
    End Sub

    ''' <summary>
    ''' Keeps the first six fixed items and removes everything after them, so items added the last
    ''' time the menu opened are not duplicated. One item is then appended for each definition row,
    ''' titled by Title and tagged with ID.
    ''' </summary>
    Private Sub miOptions_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOptions.DropDownOpening
        While miOptions.DropDownItems.Count > 6 : miOptions.DropDownItems.RemoveAt(6) : End While
        For Each selRow As dsApplication.SmallListsRow In dsDefinition
            Dim miNewDef = New ToolStripMenuItem
            miNewDef.Text = selRow.Title
            miNewDef.Tag = selRow.ID
            AddHandler miNewDef.Click, AddressOf miNewDef_Click
            miOptions.DropDownItems.Add(miNewDef)
        Next
    End Sub

    ''' <summary>
    ''' Copies the clicked item's name into the file-name box and runs the load button's handler.
    ''' The name gets the same length check, path building and error reporting as a typed name.
    ''' Reading sender.Text relies on late binding.
    ''' </summary>
    Private Sub miOpenDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtFileName.Text = sender.Text
        btnLoadFile.PerformClick()
    End Sub

    ''' <summary>
    ''' Keeps the first four fixed File items and lists every .pdef file in the definitions folder,
    ''' creating the folder first if it is missing.
    ''' </summary>
    Private Sub miFile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles miFile.DropDownOpening
        While miFile.DropDownItems.Count > 4 : miFile.DropDownItems.RemoveAt(4) : End While

        If IO.Directory.Exists(DefFilePath) = False Then
            IO.Directory.CreateDirectory(DefFilePath)
        End If
        Dim Files() As String = Directory.GetFiles(DefFilePath, "*.pdef")
        For Each selFile As String In Files
            ' Strips the folder, its separator and the five-character ".pdef" suffix, which is why
            ' DefFilePath.Length + 6 is taken off. For DefFilePath "C:\Defs" (7 chars) and
            ' "C:\Defs\Shop1.pdef" (18 chars), the text starts at index 8 with length 18-7-6 = 5,
            ' giving "Shop1". btnLoadFile_Click rebuilds the same path from that name.
            Dim miNewDef = New ToolStripMenuItem With {.Text = selFile.Substring(DefFilePath.Length + 1, selFile.Length - DefFilePath.Length - 6)}
            AddHandler miNewDef.Click, AddressOf miOpenDef_Click
            miFile.DropDownItems.Add(miNewDef)
        Next
    End Sub

#Region "Sample Form"

    ''' <summary>
    ''' In auto-print mode the form prints as soon as it is first shown and then closes, so the user
    ''' never interacts with the preview.
    ''' </summary>
    Private Sub FactorPrintM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If IsAutoPrint Then
            btnPrint.PerformClick()
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Asks for an invoice number to use as the preview sample, starting from the current row's
    ''' number. The prompt repeats until the user cancels or a number that exists is loaded.
    ''' </summary>
    Private Sub miSampleForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miSampleForm.Click
        Dim Number As Int64 = FactorRow.Number
        Using SelForm As New Factor
            Using NewNumber As New AccTools.GetNewNumber
                While NewNumber.ShowDialog(Number, "شماره فاکتور مورد نظر برای نمونه را تعیین کنید:", Number) = Windows.Forms.DialogResult.OK
                    ' Entering the number already shown leaves without reloading anything.
                    If FactorRow.Number = Number Then Exit Sub
                    ' A negative ID means no invoice of this DefineType has that number. A message
                    ' is shown and the loop prompts again.
                    Dim ID As Int64 = SelForm.GetIDByNumber(Number, DefineType)
                    If ID < 0 Then
                        ' The message is built from the form caption starting at its fifth
                        ' character, followed by the number entered.
                        AzMsgBox.Show(Text.Substring(4) & " شماره " & Number & " وجود ندارد. لطفاً شماره دیگری انتخاب نمایید.")
                    Else
                        ' Loads the invoice into dsMain. The row is then looked up there, and
                        ' nothing changes if it is still not found.
                        SelForm.FindByID(ID, dsMain)
                        If IsNothing(dsMain.AccFactor.FindByID(ID)) Then Exit Sub
                        FactorRow = dsMain.AccFactor.FindByID(ID)
                        ' The print rows are replaced with this single row, so preview and
                        ' printing use only the sample.
                        FactorRows = {FactorRow}
                        ' As in the definition menu, options are reapplied for the new row before
                        ' locations are recomputed.
                        ApplyOptions(FactorRow)
                        SetLocations()
                        Exit Sub
                    End If
                End While
            End Using
        End Using
    End Sub

#End Region
#Region "   Text File Handler"

    ''' <summary>
    ''' Writes the current layout text to DefFilePath\name.pdef. The folder is created if needed,
    ''' and the trimmed name must be at least five characters long, so "abcd" is rejected and
    ''' "abcde" is accepted.
    ''' </summary>
    Private Sub btnSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveFile.Click
        If IO.Directory.Exists(DefFilePath) = False Then
            IO.Directory.CreateDirectory(DefFilePath)
        End If
        txtFileName.Text = txtFileName.Text.Trim()
        If txtFileName.Text.Length < 5 Then
            AzMsgBox.Show("اسم فایل الگوی چاپ باید بیش از 5 حرف باشد")
            Exit Sub
        End If
        Dim filePathName As String = DefFilePath & "\" & txtFileName.Text & ".pdef"
        ' An existing file is deleted first. If deleting fails, the error is reported and shown,
        ' and nothing is written.
        If IO.File.Exists(filePathName) Then
            Try
                IO.File.Delete(filePathName)
            Catch ex As Exception
                ' Errors are first passed to Common.ReportErrors and then shown to the user with
                ' the path that failed. The other file handlers follow the same pattern.
                Common.ReportErrors(ex, "", True)
                azExceptionShow.Show(ex, "", "خطا در حذف فایل" & vbNewLine & filePathName)
                Exit Sub
            End Try
        End If
        Try
            ' Opening with append set to False truncates any file that was still there, so the
            ' saved file holds only FormDefinition.
            Dim file As New StreamWriter(filePathName, False)
            file.Write(FormDefinition)
            file.Close()
            file.Dispose()
            AzMsgBox.Show("تعریف چاپ فاکتور در فایل زیر ذخیره شد." & vbCr & vbCr & filePathName)
        Catch ex As Exception
            Common.ReportErrors(ex, "", True)
            azExceptionShow.Show(ex, "", "خطا در ایجاد فایل" & vbNewLine & filePathName)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a layout from DefFilePath\name.pdef, applying the same folder creation, trimming and
    ''' five-character rule as saving. A missing file is reported and nothing changes.
    ''' </summary>
    Private Sub btnLoadFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadFile.Click
        If IO.Directory.Exists(DefFilePath) = False Then
            IO.Directory.CreateDirectory(DefFilePath)
        End If
        txtFileName.Text = txtFileName.Text.Trim()
        If txtFileName.Text.Length < 5 Then
            AzMsgBox.Show("اسم فایل الگوی چاپ باید بیش از 5 حرف باشد")
            Exit Sub
        End If
        Dim filePathName As String = DefFilePath & "\" & txtFileName.Text & ".pdef"
        If Not File.Exists(filePathName) Then
            AzMsgBox.Show("فایل تعریف چاپ فاکتور در مسیر زیر یافت نشد." & vbCr & vbCr & filePathName)
            Exit Sub
        End If
        Try
            Using file As TextReader = New StreamReader(filePathName)
                ' The whole file replaces FormDefinition, and then the picture size is
                ' recalculated and the form repainted. Unlike the definition menu, this path does
                ' not call ApplyOptions or SetLocations.
                FormDefinition = file.ReadToEnd()
                SetPictureSize()
                Refresh()
            End Using
            AzMsgBox.Show("اطلاعات تعریف چاپ فاکتور بازخوانی شد." & vbCr & vbCr &
                          "<B><BLU>" & txtFileName.Text & "</BLU></B>")
        Catch ex As Exception
            Common.ReportErrors(ex, "", True)
            azExceptionShow.Show(ex, "", "خطا در خواندن از فایل" & vbNewLine & filePathName)
        End Try
    End Sub

#End Region

    Partial Public Class RowComparer
        Inherits System.Collections.Generic.Comparer(Of dsFactor.ViwAccFactorDetailRow)

        ''' <summary>
        ''' Rows print in the order they were entered, that is by ID.
        ''' </summary>
        Public Overrides Function Compare(x As dsFactor.ViwAccFactorDetailRow, y As dsFactor.ViwAccFactorDetailRow) As Integer
            ' Orders rows by ascending ID. Comparing ID 12 with ID 7 gives a positive result, so 7
            ' sorts first.
            Return x.ID.CompareTo(y.ID)
        End Function
    End Class

End Class
