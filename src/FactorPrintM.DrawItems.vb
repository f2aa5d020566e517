' Draws invoices onto a Graphics surface, either for the on-screen preview or for the printer, and
' skips any invoice whose page range does not cover the page chosen in cbPageNumber. For each
' invoice it first prepares data into form fields: the row, the person name, item codes, linked
' form numbers and tax status. It then draws the header and signature images, the seller and buyer
' blocks, the item table with its optional sum row, the summary, labels, signatures, the QR code
' and the watermark. Layout comes from ActiveFactor, whose rectangles and column widths are also
' overwritten along the way. Text placement relies on the shared StrFormat, whose direction flags
' are switched on and off in pairs.
Imports System.IO
Imports System.Text.RegularExpressions
Imports AccWin.AccTools
Imports FenletorLib

Partial Public Class FactorPrintM
    Inherits BaseFormRad

    ''' <summary>
    ''' IsScreen selects preview behaviour. It allows highlighting of the element named by
    ''' ActiveItem and drawing of the background form image, and it draws column boundaries even for
    ''' hidden columns; when it is False, ZoomRatio is forced to 1. Before anything is drawn, ft,
    ''' haml and Even are derived from ActiveFactor.PrintFormat. haml turns on the four extra amount
    ''' columns, their sums and the sum row, Even turns on row-number text, and ft chooses the pen
    ''' and whether the frames, grid and fixed labels are drawn.
    ''' </summary>
    Private Sub DrawItems(ByVal gr As Graphics, ByVal IsScreen As Boolean)
        Dim tmp As RectangleF
        _IsScreen = IsScreen
        Dim r As Rectangle = New Rectangle
        Dim Even As Boolean
        Dim haml As Boolean
        Dim ft As AccConfigurationValues.FactorFormatType

        Even = True

        ' Maps PrintFormat to three settings. eghtesadNovin takes the format type and haml from
        ' the configuration, with Even on. pajoohesh and format 3 use Standard with Even on, and
        ' haml only for 3. Any other value uses PrePrinted, with haml for 4 or 6 and Even only for
        ' SafeGostar or 6, so most pre-printed formats leave the row-number cells empty.
        If ActiveFactor.PrintFormat = PrintFormats.eghtesadNovin Then
            ft = SharedData.AppConfig.Factor.FactorFormat
            haml = SharedData.AppConfig.Factor.UseNewTax
            Even = True
        Else
            If ActiveFactor.PrintFormat = PrintFormats.pajoohesh OrElse ActiveFactor.PrintFormat = 3 Then
                ft = AccConfigurationValues.FactorFormatType.Standard
                Even = True
                haml = (ActiveFactor.PrintFormat = 3)
            Else
                ft = AccConfigurationValues.FactorFormatType.PrePrinted
                haml = (ActiveFactor.PrintFormat = 4 Or ActiveFactor.PrintFormat = 6)
                Even = (ActiveFactor.PrintFormat = PrintFormats.SafeGostar Or ActiveFactor.PrintFormat = 6)
            End If
        End If

        ' The old pen is disposed before a new one replaces it, which releases its GDI+ handle.
        ' When ft is neither Standard nor PrePrinted, a case only the configuration branch above
        ' can produce, the pen from the previous draw is kept unchanged.
        If ft = AccConfigurationValues.FactorFormatType.Standard Then
            MyPen.Dispose()
            MyPen = New Pen(Color.Black, 0.2)
        ElseIf ft = AccConfigurationValues.FactorFormatType.PrePrinted Then
            MyPen.Dispose()
            MyPen = New Pen(Color.Gray, 0.1)
        End If

        ' When printing, ZoomRatio becomes 1. On screen it keeps its current value, and it later
        ' becomes gr.PageScale, so the preview scales the whole layout together. Because ZoomRatio
        ' is a field, the value set here stays after the call.
        If Not IsScreen Then ZoomRatio = 1

        CalculateDetailRec(FactorRow)

        ' With millimetre page units, the layout values from ActiveFactor and the fixed sizes in
        ' this method, such as the 5 mm check boxes and the 35 × ZoomRatio cell, are millimetres
        ' before PageScale multiplies them.
        gr.PageUnit = GraphicsUnit.Millimeter

        ' factorFunc serves the whole loop for row loading, tax status and reference numbers, and
        ' it is disposed once after the last invoice. Inside the With block a leading dot refers
        ' to ActiveFactor, the layout shared by all invoices, so a width or height assigned for
        ' one invoice is still there for the next invoice and the next draw.
        Using factorFunc As New Factor
            With ActiveFactor

                ' FactorRows lists the invoices to render, and all of them draw onto the same gr.
                ' The page-range test below leaves out invoices that have nothing on the selected
                ' page.
                For Each factorItem In FactorRows

                    ' FactorRow is a form field, so after this lookup the rest of the method and
                    ' the helpers it calls work on the current invoice. When the row is not yet in
                    ' dsMain, factorFunc.FindByID is called with dsMain and the lookup is
                    ' repeated.
                    FactorRow = dsMain.AccFactor.FindByID(factorItem.ID)

                    If FactorRow Is Nothing Then
                        factorFunc.FindByID(factorItem.ID, dsMain)
                        FactorRow = dsMain.AccFactor.FindByID(factorItem.ID)
                    End If

                    ' BackColor and ForeColor hold this invoice's page range, not colours, as
                    ' CalculatePages sets them. With firstPage 2 and pageCount 3, the invoice
                    ' is drawn only for selected indexes 2, 3 and 4, and 4 is its last page.
                    Dim pageCount = FactorRow.BackColor
                    Dim firstPage = FactorRow.ForeColor

                    ' Skips invoices whose range firstPage .. firstPage + pageCount − 1 does not
                    ' contain the selected page index.
                    If firstPage + pageCount <= cbPageNumber.SelectedIndex OrElse cbPageNumber.SelectedIndex < firstPage Then Continue For

                    ' Any exception from the account lookup leaves an empty name, and drawing goes
                    ' on. This includes the exception raised when reading .Title on a lookup that
                    ' yields Nothing.
                    Try
                        FactorRow.PersonName = SharedData.FindAccListRow(FactorRow.PersonTotalID, FactorRow.PersonControlID, FactorRow.PersonDetailID1, FactorRow.PersonDetailID2, False, False).Title
                    Catch ex As Exception
                        FactorRow.PersonName = ""
                    End Try

                    ' When the row has no type, DefineType keeps its previous value, which may
                    ' come from an earlier invoice in the loop. The window caption, the document
                    ' name, the printed title and the watermark settings are all derived from it.
                    If Not FactorRow.IsTypeNull Then DefineType = FactorRow.Type

                    Me.Text = "چاپ " & Common.FactorFormName(DefineType, 1)

                    ' The patterns are greedy and, without Singleline, stop at line breaks, so
                    ' each removes from the first opening marker to the last closing marker on a
                    ' line. For example, "Paid <<<a>>> ok <<<b>>>" becomes "Paid ". The triple
                    ' form is stripped first, and the cleaned text is written back into the row.
                    If FactorRow.Description.Contains("<<<") Then FactorRow.Description = Regex.Replace(FactorRow.Description, "<<<.*>>>", "")

                    If FactorRow.Description.Contains("<<") Then FactorRow.Description = Regex.Replace(FactorRow.Description, "<<.*>>", "")

                    ' With PrintAccCode set, the OrderCode of each detail row is overwritten by
                    ' the code that PrintCodeType chooses: 0 the account code, 1 IranCode, 2
                    ' StandardCode, 3 BarCode. A row keeps its stored OrderCode when its account
                    ' or warehouse info is missing, when the chosen code is null, or when
                    ' PrintCodeType has another value. The resulting codes are measured and
                    ' printed in the item table further down.
                    If SharedData.AppConfig.Factor.PrintAccCode Then

                        For Each detailRow In FactorRow.GetViwAccFactorDetailRows

                            Dim accRow As AccWinData.dsAccounts.AccListRow = SharedData.FindAccListRow(detailRow.OrderTotalID, detailRow.OrderControlID, detailRow.OrderDetailID1, detailRow.OrderDetailID2, True, False)

                            If accRow Is Nothing Then Continue For

                            Dim wInfo = Common.GetWarehouseInfo(accRow)

                            If wInfo Is Nothing Then Continue For

                            ' Select Case is not a loop, so a Continue For inside it moves
                            ' straight on to the next detail row. This is how a null code skips
                            ' the assignment.
                            Select Case SharedData.AppConfig.Factor.PrintCodeType

                                Case 0
                                    If accRow Is Nothing Then Continue For
                                    detailRow.OrderCode = accRow.Code

                                Case 1
                                    If wInfo.IsIranCodeNull Then Continue For
                                    detailRow.OrderCode = wInfo.IranCode

                                Case 2
                                    If Not wInfo.IsStandardCodeNull Then detailRow.OrderCode = wInfo.StandardCode

                                Case 3
                                    If wInfo.IsBarCodeNull Then Continue For
                                    detailRow.OrderCode = wInfo.BarCode

                                Case Else
                                    Continue For

                            End Select

                        Next

                    End If

                    ' CreatedFrom and CreatedTo are form fields that this method does not clear.
                    ' Each is assigned only in its own branch below, and both are printed in the
                    ' label area when PrintFormNums is on.
                    If SharedData.AppConfig.Factor.PrintFormNums Then

                        Using wh As New Warehouse

                            ' A FromWarehouse that is null or True leads to CreatedFrom. A True
                            ' flag gives the warehouse form number for WarehouseID, and a null
                            ' flag gives a fixed placeholder text. Only a False flag fills
                            ' CreatedTo, with the number GetNumberWarehouseByFactorID returns for
                            ' this invoice's ID.
                            If FactorRow.IsFromWarehouseNull OrElse FactorRow.FromWarehouse = True Then

                                If Not FactorRow.IsFromWarehouseNull AndAlso FactorRow.FromWarehouse = True Then
                                    CreatedFrom = wh.GetNumberWarehouseByID(FactorRow.WarehouseID)
                                Else
                                    CreatedFrom = "ندارد"
                                End If

                            Else

                                CreatedTo = wh.GetNumberWarehouseByFactorID(FactorRow.ID)

                            End If

                        End Using

                        ' A positive OrderID replaces any CreatedFrom value set above with the
                        ' number SellFactor reports for that order. A zero or negative OrderID
                        ' keeps the earlier value.
                        If FactorRow.OrderID > 0 Then

                            Using f As New SellFactor
                                CreatedFrom = f.GetNumberByID(FactorRow.OrderID)
                            End Using

                        End If

                    End If

                    ' TaxIns is converted to InsStatus and mapped to one of four fixed labels. A
                    ' value outside those four cases leaves the TaxIns field as it was, which may
                    ' be an earlier invoice's text. The labels are printed as they stand in the
                    ' tax block.
                    If SharedData.AppConfig.Factor.PrintTaxs Then

                        Select Case CType(FactorRow.TaxIns, Tools.Tax.InsStatus)
                            Case Tools.Tax.InsStatus.Original : TaxIns = "اصلی"
                            Case Tools.Tax.InsStatus.Correlative : TaxIns = "اصلاحی"
                            Case Tools.Tax.InsStatus.Abortive : TaxIns = "ابطالی"
                            Case Tools.Tax.InsStatus.ReturnInvoice : TaxIns = "برگشتی"
                        End Select

                        ' TaxStatus takes one of three texts. It takes the success text when
                        ' TaxSendSuccess is True. Otherwise it takes the not-sent text when TaxUID
                        ' is missing by the three tests shown, and in every remaining case the
                        ' third text.
                        If factorFunc.TaxSendSuccess(FactorRow.ID) Then
                            TaxStatus = "ثبت موفق در مودیان"
                        ElseIf FactorRow.IsTaxUIDNull OrElse FactorRow.TaxUID = String.Empty OrElse FactorRow.TaxUID = Guid.Empty.ToString Then
                            TaxStatus = "به مودیان ارسال نشده"
                        Else
                            TaxStatus = "ثبت در مودیان بدون نتیجه موفق"
                        End If

                        ' The GetStatus text is appended in parentheses. When that text is empty,
                        ' the result ends in "()" and the next line cuts those two characters, so
                        ' a status "X" becomes "X()" and then "X" again.
                        TaxStatus &= "(" & factorFunc.GetStatus(FactorRow.ID) & ")"

                        If TaxStatus.EndsWith("()") Then TaxStatus = TaxStatus.Substring(0, TaxStatus.Length - 2)

                        ' IrNumber is refreshed only when IrID is present and positive; otherwise
                        ' it keeps its previous value. It is printed later in the tax block.
                        If Not FactorRow.IsIrIDNull AndAlso FactorRow.IrID > 0 Then
                            IrNumber = factorFunc.GetNumberByID(FactorRow.IrID)
                        End If

                    End If

                    ' The document name is the form name directly followed by the invoice number,
                    ' with no separator. A name "Invoice" and number 105 give "Invoice105".
                    PrintDocument1.DocumentName = Common.FactorFormName(DefineType, 1) & FactorRow.Number

                    ' StrFormat is reset at the start of each invoice: character trimming, near
                    ' line alignment, right-to-left and FitBlackBox. Later blocks flip
                    ' DirectionRightToLeft and DirectionVertical with Xor, which restores the
                    ' state only when paired with the matching Or. Starting every invoice from
                    ' this known state keeps a flag left set by an earlier invoice from carrying
                    ' over.
                    StrFormat.Trimming = StringTrimming.Character
                    StrFormat.LineAlignment = StringAlignment.Near
                    StrFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft Or StringFormatFlags.FitBlackBox

                    ' Column widths that do not apply are set to zero on ActiveFactor itself.
                    ' These are the dimension columns unless SellingType is 2, the Zowj columns
                    ' unless it is 1, and the four haml amount columns unless haml is set. Because
                    ' the layout object is shared, these zeros persist after the call. Draw steps
                    ' that test Width > 1 then skip the column, and the row-number cell takes up
                    ' the width that is freed.
                    If SharedData.AppConfig.Factor.SellingType <> 2 Then
                        .WidthWidth = 0
                        .LenghtWidth = 0
                        .HeighWidth = 0
                    End If

                    If SharedData.AppConfig.Factor.SellingType <> 1 Then
                        .ZowjKolWidth = 0
                        .ZowjInUnitLineWidth = 0
                    End If

                    If Not haml Then
                        .GrandTotalWidth = 0
                        .MaliatAvarezWidth = 0
                        .DiscontTotalWidth = 0
                        .DiscontWidth = 0
                    End If

                    ' rws holds all detail rows of the invoice in RowComparer order. A row's
                    ' 1-based position in this array is its printed row number, and it drives
                    ' paging, even-row shading and the rows-per-page arithmetic below.
                    Dim rws = FactorRow.GetViwAccFactorDetailRows

                    Array.Sort(rws, New RowComparer)

                    ' PageScale multiplies all coordinates drawn afterwards. When MonoScale is
                    ' positive, UseMonoScale is applied afterwards to the same Graphics object.
                    gr.PageScale = ZoomRatio
                    If MonoScale > 0 Then UseMonoScale(gr)

                    ' Only the preview draws the form's background picture from the file path in
                    ' FactorImage, stretched over Paper × DPM × ZoomRatio. An empty path draws
                    ' nothing, and a missing or unreadable file is swallowed by the empty Catch.
                    ' The Using block disposes the image after drawing, so the file is read again
                    ' on each preview draw.
                    If IsScreen Then
                        Try
                            tmp.X = 0
                            tmp.Y = 0
                            tmp.Width = Paper.Width * DPM * ZoomRatio
                            tmp.Height = Paper.Height * DPM * ZoomRatio
                            If .FactorImage.Trim.Length > 0 Then
                                Using img = Image.FromFile(.FactorImage.Trim)
                                    gr.DrawImage(img, tmp)
                                End Using
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    ' r starts as the margin rectangle. For the header image it is widened by the
                    ' margin on both sides. With Margin X 10, Y 10 and Width 190, r becomes X −10,
                    ' Y −10 and Width 210, and its height is SellerLoc.Y + 10.
                    r = .Margin

                    Dim p As String = ""

                    If .HeaderImg IsNot Nothing Then

                        r.X = -.Margin.X
                        r.Y = -.Margin.Y
                        r.Width += .Margin.X + .Margin.X
                        r.Height = .SellerLoc.Y + .Margin.Y

                        ' The header bytes are decoded once and cached in HeaderImage. The
                        ' MemoryStream is kept in a field rather than disposed, because an Image
                        ' made by Image.FromStream needs its stream open for as long as the image
                        ' is used. The cache is keyed only on the stream being Nothing, so later
                        ' invoices and later draws reuse the first decoded header.
                        If HeaderPictureBytes Is Nothing Then
                            HeaderPictureBytes = New MemoryStream(.HeaderImg)
                            HeaderImage = Image.FromStream(HeaderPictureBytes)
                        End If

                        DrawImage(gr, False, r, HeaderImage)

                    End If

                    ' The seller signature image goes into BuyerSignLoc when SellerInRight is set,
                    ' and into SellerSignLoc otherwise. It is cached the same way as the header.
                    If .SellerSignImg IsNot Nothing Then

                        If SharedData.AppConfig.Factor.SellerInRight Then
                            r = .BuyerSignLoc
                        Else
                            r = .SellerSignLoc
                        End If

                        If SignPictureBytes Is Nothing Then
                            SignPictureBytes = New MemoryStream(.SellerSignImg)
                            SignImage = Image.FromStream(SignPictureBytes)
                        End If

                        ' The image is fitted inside r and centred along the longer side while
                        ' keeping its aspect ratio. For r 40 × 20 and a 100 × 100 image, signW is
                        ' 20, so X moves by 10 and the width becomes 20. For r 20 × 40 and a 200 ×
                        ' 100 image, signH is 10 and Y moves by 15.
                        If r.Width > r.Height Then
                            Dim signW As Integer = r.Height * (SignImage.Width / SignImage.Height)
                            r.X += (r.Width - signW) / 2
                            r.Width = signW
                        Else
                            Dim signH As Integer = r.Width * (SignImage.Height / SignImage.Width)
                            r.Y += (r.Height - signH) / 2
                            r.Height = signH
                        End If

                        DrawImage(gr, False, r, SignImage)

                    End If

                    ' d wraps the invoice date. Value receives TarikhShamsi, whether the separator
                    ' differs from "/", the inverse of PrintCentury, and the separator itself. The
                    ' QR text later formats the same date with "/" and TarikhBaGharn instead.
                    Dim d As New PersianDate(FactorRow._Date)

                    ' With PrintRecForNumbers, a box is drawn around the date field, and the date
                    ' text is drawn inside it.
                    If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .DateLoc)

                    ' A DrawText result of False ends the whole routine here, as it does for the
                    ' other tested calls in this method, so the rest of the page and any later
                    ' invoices stay undrawn. The second argument is True only on screen while
                    ' ActiveItem names this element.
                    If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DateOf, .ValueFont, .DateLoc, d.Value(SharedData.AppConfig.Company.TarikhShamsi, ActiveFactor.DateSeparator <> "/", Not ActiveFactor.PrintCentury, ActiveFactor.DateSeparator)) = False Then Exit Sub

                    ' With PrintForDarman, ShomShenas is printed on a second line below the date,
                    ' moved down by 1.1 times the date label height. A label height of 6 moves it
                    ' 6.6, which the Integer Y rounds, so Y 50 becomes 57.
                    If SharedData.AppConfig.Factor.PrintForDarman Then
                        r = .DateLoc
                        r.Y += .DateLblLoc.Height * 1.1
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DateOf, .ValueFont, r, SharedData.AppConfig.Company.ShomShenas) = False Then Exit Sub
                    End If

                    ' A null name gets a fixed placeholder before trimming, so the string calls
                    ' that follow always have text to work on.
                    If FactorRow.IsPersonNameNull Then FactorRow.PersonName = "«نامشخص»"

                    Dim PersonName = FactorRow.PersonName.Trim

                    ' TrimLastDash drops everything from the last dash on, so "Store A-12" becomes
                    ' "Store A". A name that starts with its only dash becomes empty.
                    If SharedData.AppConfig.Factor.TrimLastDash AndAlso PersonName.Contains("-") Then
                        Dim dashPos = PersonName.LastIndexOf("-")
                        PersonName = PersonName.Substring(0, dashPos)
                    End If

                    ' TrimLastBraces removes a trailing bracketed part, so "Store (12)" becomes
                    ' "Store ". When the only "(" is the first character, bracePos is 0 and the
                    ' name is left alone. GetShortAccountName is applied after both trims.
                    If SharedData.AppConfig.Factor.TrimLastBraces AndAlso PersonName.EndsWith(")") Then
                        Dim bracePos = PersonName.LastIndexOf("(")
                        If bracePos > 0 Then PersonName = PersonName.Substring(0, bracePos)
                    End If

                    PersonName = Common.GetShortAccountName(PersonName)

                    ' The seller block is drawn in the designer, where DefineFactor is set, or
                    ' when PrintSeller is on. Below ProFactorBuy, the company configuration fills
                    ' the seller block and the invoice person fills the buyer block. From
                    ' ProFactorBuy up the roles swap: the person's data goes into the seller
                    ' rectangles, and the company's data goes into the buyer rectangles.
                    If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSeller Then

                        If DefineType < AccTypes.FactorType.ProFactorBuy Then

                            ' The seller name is centred when the name label is at most 2 high or
                            ' does not overlap the seller block. Otherwise it starts at the near
                            ' side, beside the label.
                            If .SellerTitleLblLoc.Height <= 2 OrElse .SellerTitleLblLoc.IntersectsWith(.SellerLoc) = False Then
                                StrFormat.Alignment = StringAlignment.Center
                            Else
                                StrFormat.Alignment = StringAlignment.Near
                            End If

                            ' Each company field is guarded by DefineFactor or its own print flag,
                            ' so the designer shows all of them while printing shows only the
                            ' enabled ones. SellerLoc is passed as the clipping area for the
                            ' block.
                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerName Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTitle, .SellerNameFont, .SellerTitleLoc, SharedData.AppConfig.Factor.SellerName, .SellerLoc) = False Then Exit Sub
                            End If

                            StrFormat.Alignment = StringAlignment.Near

                            ' The plain box behind the financial code needs PrintRecForNumbers,
                            ' and also either PrintRecForAccNo off or the financial code being the
                            ' active item. With PrintRecForAccNo on, DrawTextWithRec draws the
                            ' value below instead, with the count 14.
                            If SharedData.AppConfig.Factor.PrintRecForAccNo = False OrElse ActiveItem = ActiveItems.SellerFinancialCode Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerFinancialCodeLoc)
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerAddress Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerAddress, .ValueFont, .SellerAddressLoc, SharedData.AppConfig.Company.Address, .SellerLoc) = False Then Exit Sub
                            End If

                            ' Numbers are drawn far-aligned and left to right. Xor clears the
                            ' right-to-left flag, which is set at this point, and the Or after the
                            ' postal code sets it again for the text that follows.
                            StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionRightToLeft
                            StrFormat.Alignment = StringAlignment.Far

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerAccNo Then
                                If SharedData.AppConfig.Factor.PrintRecForAccNo Then
                                    If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFinancialCode, .ValueFont, .SellerFinancialCodeLoc, SharedData.AppConfig.Company.FinancialCode, .SellerLoc, 14) = False Then Exit Sub
                                Else
                                    If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFinancialCode, .ValueFont, .SellerFinancialCodeLoc, SharedData.AppConfig.Company.FinancialCode, .SellerLoc) = False Then Exit Sub
                                End If
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerTel Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTel, .ValueFont, .SellerTelLoc, SharedData.AppConfig.Company.Tel, .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerFax Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFax, .ValueFont, .SellerFaxLoc, SharedData.AppConfig.Company.Fax, .SellerLoc) = False Then Exit Sub
                            End If

                            ' One flag, PrintSellerEmail, controls both the e-mail and the web
                            ' address. The labels further down are guarded the same way.
                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerEmail Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerEmail, .ValueFont, .SellerEmailLoc, SharedData.AppConfig.Company.Email, .SellerLoc) = False Then Exit Sub
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerWeb, .ValueFont, .SellerWebLoc, SharedData.AppConfig.Company.Web, .SellerLoc) = False Then Exit Sub
                            End If

                            ' The identifier and the postal code follow the same pattern as the
                            ' financial code: a plain box plus text, or DrawTextWithRec with the
                            ' counts 11 and 10.
                            If SharedData.AppConfig.Factor.PrintRecForID = False OrElse ActiveItem = ActiveItems.SellerShenas Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerShenasLoc)
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForID Then
                                If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerShenas, .ValueFont, .SellerShenasLoc, SharedData.AppConfig.Company.ShomShenas, .SellerLoc, 11) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerShenas, .ValueFont, .SellerShenasLoc, SharedData.AppConfig.Company.ShomShenas, .SellerLoc) = False Then Exit Sub
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForPostCode = False OrElse ActiveItem = ActiveItems.SellerPosti Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerPostiLoc)
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForPostCode Then
                                If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerPosti, .ValueFont, .SellerPostiLoc, SharedData.AppConfig.Company.PostalCode, .SellerLoc, 10) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerPosti, .ValueFont, .SellerPostiLoc, SharedData.AppConfig.Company.PostalCode, .SellerLoc) = False Then Exit Sub
                            End If

                            StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
                            StrFormat.Alignment = StringAlignment.Near

                        Else

                            ' In the swapped layout the person's name is centred in the seller
                            ' title area. The person's fields are drawn without the per-field
                            ' print flags that guard the company's fields.
                            StrFormat.Alignment = StringAlignment.Center

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTitle, .SellerNameFont, .SellerTitleLoc, PersonName, .SellerLoc) = False Then Exit Sub

                            StrFormat.Alignment = StringAlignment.Near

                            If SharedData.AppConfig.Factor.PrintRecForAccNo = False OrElse ActiveItem = ActiveItems.SellerFinancialCode Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerFinancialCodeLoc)
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerAddress, .ValueFont, .SellerAddressLoc, FactorRow.PersonAddress, .SellerLoc) = False Then Exit Sub

                            StrFormat.Alignment = StringAlignment.Far
                            ' As in the company branch, the numeric person fields are drawn left
                            ' to right, and the right-to-left flag is set again at the end of the
                            ' branch.
                            StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionRightToLeft

                            If SharedData.AppConfig.Factor.PrintRecForAccNo Then
                                If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFinancialCode, .ValueFont, .SellerFinancialCodeLoc, FactorRow.PersonFinancialCode, .SellerLoc, 14) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFinancialCode, .ValueFont, .SellerFinancialCodeLoc, FactorRow.PersonFinancialCode, .SellerLoc) = False Then Exit Sub
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTel, .ValueFont, .SellerTelLoc, FactorRow.PersonTel, .SellerLoc) = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFax, .ValueFont, .SellerFaxLoc, FactorRow.PersonFax, .SellerLoc) = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerEmail, .ValueFont, .SellerEmailLoc, FactorRow.PersonEmail, .SellerLoc) = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerWeb, .ValueFont, .SellerWebLoc, FactorRow.PersonWeb, .SellerLoc) = False Then Exit Sub

                            If SharedData.AppConfig.Factor.PrintRecForID = False OrElse ActiveItem = ActiveItems.SellerShenas Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerShenasLoc)
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForID Then
                                If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerShenas, .ValueFont, .SellerShenasLoc, FactorRow.PersonShenase, .SellerLoc, 11) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerShenas, .ValueFont, .SellerShenasLoc, FactorRow.PersonShenase, .SellerLoc) = False Then Exit Sub
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForPostCode = False OrElse ActiveItem = ActiveItems.SellerPosti Then
                                If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .SellerPostiLoc)
                            End If

                            If SharedData.AppConfig.Factor.PrintRecForPostCode Then
                                If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerPosti, .ValueFont, .SellerPostiLoc, FactorRow.PersonCodePosti, .SellerLoc, 10) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerPosti, .ValueFont, .SellerPostiLoc, FactorRow.PersonCodePosti, .SellerLoc) = False Then Exit Sub
                            End If

                            StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
                            StrFormat.Alignment = StringAlignment.Near

                        End If

                    End If

                    ' The buyer block is drawn on every invoice, unlike the seller block. Name and
                    ' address are right-to-left and near-aligned, and numeric fields switch to
                    ' left to right, far-aligned.
                    If DefineType < AccTypes.FactorType.ProFactorBuy Then

                        StrFormat.Alignment = StringAlignment.Near

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTitle, .BuyerNameFont, .BuyerTitleLoc, PersonName, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerAddress, .ValueFont, .BuyerAddressLoc, FactorRow.PersonAddress, .BuyerLoc) = False Then Exit Sub

                        StrFormat.Alignment = StringAlignment.Far
                        StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionRightToLeft

                        If SharedData.AppConfig.Factor.PrintRecForAccNo = False OrElse ActiveItem = ActiveItems.BuyerFinancialCode Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerFinancialCodeLoc)
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForAccNo Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFinancialCode, .ValueFont, .BuyerFinancialCodeLoc, FactorRow.PersonFinancialCode, .BuyerLoc, 14) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFinancialCode, .ValueFont, .BuyerFinancialCodeLoc, FactorRow.PersonFinancialCode, .BuyerLoc) = False Then Exit Sub
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTel, .ValueFont, .BuyerTelLoc, FactorRow.PersonTel, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFax, .ValueFont, .BuyerFaxLoc, FactorRow.PersonFax, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerEmail, .ValueFont, .BuyerEmailLoc, FactorRow.PersonEmail, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerWeb, .ValueFont, .BuyerWebLoc, FactorRow.PersonWeb, .BuyerLoc) = False Then Exit Sub

                        If SharedData.AppConfig.Factor.PrintRecForID = False OrElse ActiveItem = ActiveItems.BuyerShenas Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerShenasLoc)
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForID Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerShenas, .ValueFont, .BuyerShenasLoc, FactorRow.PersonShenase, .BuyerLoc, 11) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerShenas, .ValueFont, .BuyerShenasLoc, FactorRow.PersonShenase, .BuyerLoc) = False Then Exit Sub
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForPostCode = False OrElse ActiveItem = ActiveItems.BuyerPosti Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerPostiLoc)
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForPostCode Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerPosti, .ValueFont, .BuyerPostiLoc, FactorRow.PersonCodePosti, .BuyerLoc, 10) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerPosti, .ValueFont, .BuyerPostiLoc, FactorRow.PersonCodePosti, .BuyerLoc) = False Then Exit Sub
                        End If

                        StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
                        StrFormat.Alignment = StringAlignment.Near

                    Else

                        ' For the types from ProFactorBuy up, the buyer block shows the company's
                        ' own configured details, drawn with the same box and direction rules.
                        StrFormat.Alignment = StringAlignment.Near

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTitle, .BuyerNameFont, .BuyerTitleLoc, SharedData.AppConfig.Factor.SellerName, .BuyerLoc) = False Then Exit Sub

                        If SharedData.AppConfig.Factor.PrintRecForAccNo = False OrElse ActiveItem = ActiveItems.BuyerFinancialCode Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerFinancialCodeLoc)
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerAddress, .ValueFont, .BuyerAddressLoc, SharedData.AppConfig.Company.Address, .BuyerLoc) = False Then Exit Sub

                        StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionRightToLeft
                        StrFormat.Alignment = StringAlignment.Far

                        If SharedData.AppConfig.Factor.PrintRecForAccNo Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFinancialCode, .ValueFont, .BuyerFinancialCodeLoc, SharedData.AppConfig.Company.FinancialCode, .BuyerLoc, 14) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFinancialCode, .ValueFont, .BuyerFinancialCodeLoc, SharedData.AppConfig.Company.FinancialCode, .BuyerLoc) = False Then Exit Sub
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTel, .ValueFont, .BuyerTelLoc, SharedData.AppConfig.Company.Tel, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFax, .ValueFont, .BuyerFaxLoc, SharedData.AppConfig.Company.Fax, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerEmail, .ValueFont, .BuyerEmailLoc, SharedData.AppConfig.Company.Email, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerWeb, .ValueFont, .BuyerWebLoc, SharedData.AppConfig.Company.Web, .BuyerLoc) = False Then Exit Sub

                        If SharedData.AppConfig.Factor.PrintRecForID = False OrElse ActiveItem = ActiveItems.BuyerShenas Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerShenasLoc)
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForID Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerShenas, .ValueFont, .BuyerShenasLoc, SharedData.AppConfig.Company.ShomShenas, .BuyerLoc, 11) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerShenas, .ValueFont, .BuyerShenasLoc, SharedData.AppConfig.Company.ShomShenas, .BuyerLoc) = False Then Exit Sub
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForPostCode = False OrElse ActiveItem = ActiveItems.BuyerPosti Then
                            If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .BuyerPostiLoc)
                        End If

                        If SharedData.AppConfig.Factor.PrintRecForPostCode Then
                            If DrawTextWithRec(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerPosti, .ValueFont, .BuyerPostiLoc, SharedData.AppConfig.Company.PostalCode, .BuyerLoc, 10) = False Then Exit Sub
                        Else
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerPosti, .ValueFont, .BuyerPostiLoc, SharedData.AppConfig.Company.PostalCode, .BuyerLoc) = False Then Exit Sub
                        End If

                        StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
                        StrFormat.Alignment = StringAlignment.Near

                    End If

                    ' buy is the first item row: the table's rectangle moved below the title and
                    ' one ItemHeight tall.
                    Dim buy = .DetailLoc
                    buy.Y += .DetailTitleHeight
                    buy.Height = .ItemHeight

                    ' When not even one row fits under the title, a status message is shown and
                    ' nothing more is drawn. For example, DetailLoc height 16, title 10 and
                    ' ItemHeight 8 give Floor(6 / 8) = 0.
                    If CInt(Math.Floor((.DetailLoc.Height - .DetailTitleHeight) / .ItemHeight)) <= 0 Then
                        tspHelp.Text = "وضعیت موجود غیر قابل قبول است. - در این وضعیت، كالاها غیر قابل چاپ هستند."
                        Exit Sub
                    End If

                    ' This is the invoice's last page when the selected index equals firstPage +
                    ' pageCount − 1. Further down, the test pageCount = SelectedIndex − firstPage +
                    ' 1 is the same condition rearranged. It gates the summary, its labels,
                    ' the description and, unless ShowSignAllPage is set, the signatures.
                    Dim IsLastPage As Boolean = cbPageNumber.SelectedIndex = firstPage + pageCount - 1

                    ' WorkingHeigh is the height the table can take when it stretches down the
                    ' page: Margin.Height minus DetailLoc.Top minus 1. When signatures repeat on
                    ' all pages, the signature box height is also taken off. Margin.Height 277 and
                    ' top 90 give 186, and a 30 high signature box leaves 156.
                    Dim WorkingHeigh = .Margin.Height - .DetailLoc.Top - 1

                    If SharedData.AppConfig.Factor.ShowSignAllPage Then WorkingHeigh -= .SellerSignLoc.Height

                    ' CalcOldHeight keeps the designed table height so that full-page mode can
                    ' restore it on the last page. DetailLoc is a field of the shared
                    ' ActiveFactor, so the heights assigned below stay until they are assigned
                    ' again.
                    Dim CalcOldHeight = .DetailLoc.Height

                    ' On a page before the last, full-page mode and the designer stretch the table
                    ' to WorkingHeigh. Otherwise the height fits the remaining rows, capped at
                    ' WorkingHeigh. With WorkingHeigh 186, title 10 and ItemHeight 8, 22 rows fit.
                    ' At page offset 1 with 50 rows, k is 22 and 28 rows remain, giving 234, which
                    ' is capped to 186. When k is larger than the row count, k becomes the row
                    ' count and the height becomes the title height alone.
                    If Not IsLastPage Then
                        If SharedData.AppConfig.Factor.PrintFullPage OrElse DefineFactor Then
                            .DetailLoc.Height = WorkingHeigh
                        Else
                            Dim k As Integer = cbPageNumber.SelectedIndex - firstPage
                            If k < 0 Then k = 0
                            k = k * Math.Floor((WorkingHeigh - .DetailTitleHeight) / .ItemHeight)
                            If rws.Length - k < 0 Then k = rws.Length
                            .DetailLoc.Height = Math.Min(WorkingHeigh, .DetailTitleHeight + (rws.Length - k) * .ItemHeight)
                            If .DetailLoc.Height < 0 Then
                                AzMsgBox.Show(String.Format("Error On DetailLoc:{0:d}", .DetailLoc.Height))
                                Exit Sub
                            End If
                        End If
                    End If

                    ' On the last page, full-page mode and the designer restore the designed
                    ' height, which leaves the summary where it was designed. Only the shrinking
                    ' branch calls MoveUpSummary.
                    If IsLastPage Then
                        If SharedData.AppConfig.Factor.PrintFullPage OrElse DefineFactor Then
                            .DetailLoc.Height = CalcOldHeight
                        Else
                            ' On the last page, outside full-page mode, the table shrinks to
                            ' the rows left, plus one for the sum row when haml is set. Take
                            ' firstPage 0, 22 rows per page, SelectedIndex 2 and 50 rows: k is 44
                            ' and 6 rows remain, or 7 with haml. The height is then 10 + 7 × 8
                            ' = 66.
                            Dim k As Integer = (cbPageNumber.SelectedIndex - firstPage) * Math.Floor((WorkingHeigh - .DetailTitleHeight) / .ItemHeight)
                            .DetailLoc.Height = Math.Min(WorkingHeigh, .DetailTitleHeight + (rws.Length - k + IIf(haml, 1, 0)) * .ItemHeight)
                            If .DetailLoc.Height < 0 Then .DetailLoc.Height = 0
                            ' MoveUpSummary receives the gap between the summary top and the new
                            ' table bottom. A table ending at 156 with SummaryLoc.Top at 210 gives
                            ' 54.
                            MoveUpSummary(.SummaryLoc.Top - .DetailLoc.Bottom)
                        End If
                    End If

                    ' i is the 1-based invoice row where this page starts: (SelectedIndex −
                    ' firstPage) × rows per page + 1. When ShowSumAllPage is on, one ItemHeight
                    ' is reserved for the sum row before rows per page is counted. Take
                    ' WorkingHeigh 186, DetailTitleHeight 10, ItemHeight 8 and ShowSumAllPage:
                    ' rows per page is Floor(168 / 8) = 21, so page offset 2 starts at row 43.
                    Dim i As Integer = ((cbPageNumber.SelectedIndex - firstPage) * Math.Floor((WorkingHeigh - .DetailTitleHeight - IIf(SharedData.AppConfig.Factor.ShowSumAllPage, .ItemHeight, 0)) / .ItemHeight)) + 1
                    ' ind keeps this page's first row number. i is reused by the code-width scan
                    ' below and is set back to ind before the rows are drawn.
                    Dim ind As Integer = i

                    Dim Phmax As Integer = 0
                    Dim digit As String = ""
                    Dim ms As SizeF

                    ' Phmax is the width of the item-code cell, found by measuring ".." plus each
                    ' code in DetailDigitFont. buy does not move inside this loop, so the scan
                    ' runs from the page's first row until i passes rws.Length. The result is at
                    ' least 10 and at most half of DescriptionWidth. Codes measuring 8 and 18 give
                    ' 18, and a DescriptionWidth of 30 would cap it at 15.
                    If SharedData.AppConfig.Factor.PrintAccCode Then

                        While buy.Bottom <= .DetailLoc.Bottom

                            If i > rws.Length Then Exit While

                            Dim dr = rws(i - 1)

                            If Not dr.IsOrderCodeNull Then

                                digit = dr.OrderCode

                                ' When PrintAccCode equals 1 and the code has a dash after its
                                ' first character, the code is cut to the text starting two
                                ' characters after the last dash. "AB-X123" keeps "123", and
                                ' Math.Min keeps the start inside the string when the dash is
                                ' last.
                                If SharedData.AppConfig.Factor.PrintAccCode = 1 AndAlso digit.LastIndexOf("-") > 0 Then
                                    digit = digit.Substring(Math.Min(digit.LastIndexOf("-") + 2, digit.Length))
                                End If

                                ms = gr.MeasureString(".." & digit, .DetailDigitFont, buy.Width, StrFormat)

                                Phmax = Math.Max(Phmax, ms.Width)

                            End If

                            i += 1

                        End While

                        i = 1

                        If Phmax < 10 Then Phmax = 10

                        If Phmax > .DescriptionWidth / 2 Then Phmax = .DescriptionWidth / 2

                    End If

                    ' The format uses thousands separators and up to two decimals, with negatives
                    ' in parentheses. 1234567.891 prints as "1,234,567.89" and −50 as "(50)". A
                    ' zero falls under the first section and prints as "0".
                    Const NumFormat = "#,#0.##;(#,#0.##)"
                    ' These totals are summed over all rows of the invoice, not only the rows on
                    ' this page. A sum row on an earlier page under ShowSumAllPage therefore shows
                    ' the whole invoice's totals, and the summary and QR text use the same
                    ' figures.
                    Dim summary As Decimal = 0,
                        summaryTotal As Decimal = 0,
                        summaryValue As Decimal = 0,
                        summarydiscont As Decimal = 0,
                        summaryGand As Decimal = 0,
                        summaryMaliat2 As Decimal = 0,
                        summarydiscont2 As Decimal = 0,
                        Total As Decimal = 0,
                        sumMaliat As Decimal = 0,
                        SumDiscont As Decimal = 0,
                        sumHaml As Decimal = 0,
                        sumDiscontFRows As Decimal = 0,
                        sumFHaml As Decimal = 0,
                        PrePay As Decimal = 0,
                        sumValue2Body As Decimal = 0,
                        sumValue2Line As Decimal = 0

                    For Each dr In rws

                        ' Null Maliat, Avarez and Discont values are written back as 0 into the
                        ' rows themselves, before they are read for sums and drawing.
                        If dr.IsMaliatNull Then dr.Maliat = 0
                        If dr.IsAvarezNull Then dr.Avarez = 0
                        If dr.IsDiscontNull Then dr.Discont = 0

                        summary += dr.DiscontTotal
                        sumValue2Body += dr.Request

                        If Not dr.IsValue2Null Then sumValue2Line += dr.Value2

                        ' Quantity totals leave out rows whose warehouse description starts with
                        ' the marker tested here. Such a row's Request and Value2 are taken off
                        ' again after being added, while its amounts still count in summary.
                        Dim order = SharedData.FindAccListRow(dr.OrderTotalID, dr.OrderControlID, dr.OrderDetailID1, dr.OrderDetailID2, False, False)

                        If order IsNot Nothing Then

                            Dim WarehInfo = Common.GetWarehouseInfo(order)

                            If WarehInfo IsNot Nothing AndAlso Not WarehInfo.IsDescriptionNull AndAlso WarehInfo.Description.StartsWith("«خدمات»") Then

                                sumValue2Body -= dr.Request

                                If Not dr.IsValue2Null Then sumValue2Line -= dr.Value2

                            End If

                        End If

                        ' The per-column haml sums feed the sum row. summaryGand also replaces
                        ' summary in the payable total when haml is set, and summaryMaliat2 and
                        ' summarydiscont2 also feed the QR text.
                        If haml Then
                            sumDiscontFRows += dr.DiscontTotal
                            summaryGand += dr.GrandTotal
                            summaryMaliat2 += dr.MaliatAvarez
                            summarydiscont2 += dr.DiscontTotal
                            summarydiscont += dr.Discont
                            summaryTotal += dr.TotalPrice
                            summaryValue += dr.Request
                            sumHaml += dr.Haml
                        End If

                    Next

                    'Draw DetailHead
                    buy = .DetailLoc
                    ' This fills the strip below the title, to the right of all the listed
                    ' columns, where the row numbers sit. With DetailLoc X 0 and width 190 and
                    ' columns adding up to 175, the fill covers X 175 to 190.
                    buy.Y += .DetailTitleHeight
                    buy.X = buy.Left +
                    .GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth +
                    .TotalPriceWidth + .UnitWidth + .NetPriceWidth + .ZowjKolWidth + .ZowjInUnitLineWidth + .ValueWidth + .DescriptionWidth + .CodeWidth
                    buy.Height = buy.Height - .DetailTitleHeight
                    buy.Width = .DetailLoc.Width - buy.X
                    DrawRectangleFill(gr, buy)
                    'End Draw DetailHead

                    buy = .DetailLoc
                    ' The row cursor goes back to the first slot and the page's first row, which
                    ' the code-width scan moved.
                    buy.Y += .DetailTitleHeight
                    buy.Height = .ItemHeight
                    i = ind

                    'DrawDetailBodyItem
                    While buy.Bottom <= .DetailLoc.Bottom

                        ' The sum-row step is taken when the rows run out, or, with
                        ' ShowSumAllPage, when the current slot reaches into the table's last
                        ' slot. For a bottom of 250 and ItemHeight 8, that is any slot ending
                        ' below 242, which keeps the last slot free for sums on every page.
                        If i > rws.Length OrElse (buy.Bottom > .DetailLoc.Bottom - .ItemHeight AndAlso SharedData.AppConfig.Factor.ShowSumAllPage) Then

                            ' Sums are drawn on every page with ShowSumAllPage, otherwise only on
                            ' the invoice's last page, and only when haml is set. Without haml the
                            ' loop goes on: it stops at the next row-count test, or it draws one
                            ' more row.
                            If SharedData.AppConfig.Factor.ShowSumAllPage OrElse pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then

                                If haml Then
                                    buy.Y += .ItemHeight

                                    StrFormat.Alignment = StringAlignment.Near

                                    ' The sum row is placed in the table's last slot,
                                    ' DetailLoc.Bottom − ItemHeight, wherever the item rows ended.
                                    ' Its cells start at X 0 and use the same widths as the rows,
                                    ' so each sum lines up under its column.
                                    buy.Y = .DetailLoc.Bottom - .ItemHeight
                                    buy.Height = .ItemHeight

                                    If .GrandTotalWidth > 1 Then
                                        buy.X = 0
                                        buy.Width = .GrandTotalWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, summaryGand.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    If .MaliatAvarezWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .MaliatAvarezWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, summaryMaliat2.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    If .DiscontTotalWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .DiscontTotalWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, summarydiscont2.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    If .DiscontWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .DiscontWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, summarydiscont.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    If SharedData.AppConfig.Factor.UseHaml AndAlso .DetailHamlWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .DetailHamlWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, sumHaml.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    If .TotalPriceWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .TotalPriceWidth
                                        If DrawText(gr, False, .DetailDigitFont, buy, summaryTotal.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    ' The net-price, unit and Zowj cells have no sum. These steps
                                    ' only move X forward, without drawing, so that the quantity
                                    ' total falls under the quantity column.
                                    If .NetPriceWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .NetPriceWidth

                                        If SharedData.AppConfig.Factor.SellingType <> 1 Then
                                            buy.X = buy.Right
                                            buy.Width = .UnitWidth
                                        Else
                                            buy.X = buy.Right
                                            buy.Width = .ZowjKolWidth
                                            buy.X = buy.Right
                                            buy.Width = .ZowjInUnitLineWidth
                                        End If
                                    End If

                                    If .ValueWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .ValueWidth
                                        StrFormat.Alignment = StringAlignment.Center
                                        If DrawText(gr, False, .DetailDigitFont, buy, summaryValue.ToString(NumFormat)) = False Then Exit Sub
                                    End If

                                    StrFormat.Alignment = StringAlignment.Near

                                    Exit While
                                End If

                            End If

                        End If

                        ' Once the rows are used up, the loop ends here, leaving the remaining
                        ' slots empty.
                        If i > rws.Length Then Exit While

                        Dim dr = rws(i - 1)

                        ' Even row numbers (2, 4, 6, …) get a shaded band across the full table
                        ' width before their cells are drawn.
                        If i Mod 2 = 0 Then
                            buy.X = 0
                            buy.Width = .DetailLoc.Width
                            DrawRectangleFillEven(gr, buy)
                        End If

                        StrFormat.Alignment = StringAlignment.Near
                        StrFormat.LineAlignment = StringAlignment.Center

                        ' Cells are laid out from X 0: buy starts with width 0, and each column
                        ' sets X to the previous Right. W starts at the table width and loses each
                        ' column used, so what is left becomes the row-number cell. A width of 190
                        ' with columns 30, 25, 20, 15 and 70 leaves 30.
                        buy.X = 0
                        buy.Width = 0

                        Dim W As Integer = .DetailLoc.Width

                        ' The four haml columns and the optional haml column come first, then
                        ' total and unit price, each taken only when its width is above 1.
                        If haml Then

                            If .GrandTotalWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .GrandTotalWidth
                                W -= .GrandTotalWidth
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.GrandTotal.ToString(NumFormat)) = False Then Exit Sub
                            End If

                            If .MaliatAvarezWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .MaliatAvarezWidth
                                W -= .MaliatAvarezWidth
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.MaliatAvarez.ToString(NumFormat)) = False Then Exit Sub
                            End If

                            If .DiscontTotalWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .DiscontTotalWidth
                                W -= .DiscontTotalWidth
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.DiscontTotal.ToString(NumFormat)) = False Then Exit Sub
                            End If

                            If .DiscontWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .DiscontWidth
                                W -= .DiscontWidth
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.Discont.ToString(NumFormat)) = False Then Exit Sub
                            End If

                            If SharedData.AppConfig.Factor.UseHaml AndAlso .DetailHamlWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .DetailHamlWidth
                                W -= .DetailHamlWidth
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.Haml.ToString(NumFormat)) = False Then Exit Sub
                            End If

                        End If

                        If .TotalPriceWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .TotalPriceWidth
                            W -= .TotalPriceWidth
                            If DrawText(gr, False, .DetailDigitFont, buy, dr.TotalPrice.ToString(NumFormat)) = False Then Exit Sub
                        End If

                        If .NetPriceWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .NetPriceWidth
                            W -= .NetPriceWidth
                            If DrawText(gr, False, .DetailDigitFont, buy, dr.NetPrice.ToString(NumFormat)) = False Then Exit Sub
                        End If

                        StrFormat.Alignment = StringAlignment.Center

                        ' SellingType 1 uses the two Zowj columns. Any other value uses the unit
                        ' column, and value 2 adds width, length and height columns after it.
                        If SharedData.AppConfig.Factor.SellingType <> 1 Then

                            buy.X = buy.Right
                            buy.Width = .UnitWidth
                            W -= .UnitWidth

                            ' With Use2Unit and UniqueUnit, the unit cell shows the Value2
                            ' quantity as a number, because the unit names move into the column
                            ' titles. Otherwise it shows unit names.
                            If SharedData.AppConfig.Factor.Use2Unit AndAlso SharedData.AppConfig.Factor.UniqueUnit Then

                                If dr.IsValue2Null = False Then
                                    If DrawText(gr, False, .DetailDigitFont, buy, dr.Value2.ToString("#,#0.###;(#,#0.###);0")) = False Then Exit Sub
                                End If

                            Else

                                ' With Use2Unit, the cell is split into two halves: the first unit
                                ' name goes on top and the second unit name below, after which Y
                                ' and the height are put back. An ItemHeight of 8 gives two halves
                                ' of 4.
                                If SharedData.AppConfig.Factor.Use2Unit Then buy.Height /= 2

                                If dr.IsUnitNameNull = False Then
                                    If DrawText(gr, False, .DetailTextFont, buy, dr.UnitName) = False Then Exit Sub
                                End If

                                If SharedData.AppConfig.Factor.Use2Unit Then

                                    buy.Y += buy.Height

                                    If dr.IsUnit2NameNull = False Then
                                        If DrawText(gr, False, .DetailTextFont, buy, dr.Unit2Name) = False Then Exit Sub
                                    End If

                                    buy.Y -= buy.Height
                                    buy.Height = .ItemHeight

                                End If

                            End If

                            If SharedData.AppConfig.Factor.SellingType = 2 Then

                                buy.X = buy.Right
                                buy.Width = .WidthWidth
                                W -= .WidthWidth

                                If dr.IsWidthNull = False Then
                                    If DrawText(gr, False, .DetailDigitFont, buy, dr.Width.ToString(NumFormat)) = False Then Exit Sub
                                End If

                                buy.X = buy.Right
                                buy.Width = .LenghtWidth
                                W -= .LenghtWidth

                                If dr.IsLenghtNull = False Then
                                    If DrawText(gr, False, .DetailDigitFont, buy, dr.Lenght.ToString(NumFormat)) = False Then Exit Sub
                                End If

                                buy.X = buy.Right
                                buy.Width = .HeighWidth
                                W -= .HeighWidth

                                If dr.IsHeighNull = False Then
                                    If DrawText(gr, False, .DetailDigitFont, buy, dr.Heigh.ToString(NumFormat)) = False Then Exit Sub
                                End If

                            End If

                        Else

                            buy.X = buy.Right
                            buy.Width = .ZowjKolWidth
                            W -= .ZowjKolWidth

                            If dr.IsZowjKolNull = False Then
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.ZowjKol.ToString(NumFormat)) = False Then Exit Sub
                            End If

                            buy.X = buy.Right
                            buy.Width = .ZowjInUnitLineWidth
                            W -= .ZowjInUnitLineWidth

                            If dr.IsZowjInUnitNull = False Then
                                If DrawText(gr, False, .DetailDigitFont, buy, dr.ZowjInUnit.ToString(NumFormat)) = False Then Exit Sub
                            End If

                        End If

                        StrFormat.Alignment = StringAlignment.Near

                        ' Quantities print with up to three decimals, negatives in parentheses and
                        ' zero as "0". 1234.5 prints "1,234.5" and −2 prints "(2)". With two units
                        ' the cell is split like the unit cell.
                        If .ValueWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .ValueWidth
                            W -= .ValueWidth
                            StrFormat.Alignment = StringAlignment.Center

                            If SharedData.AppConfig.Factor.Use2Unit AndAlso SharedData.AppConfig.Factor.UniqueUnit Then

                                If DrawText(gr, False, .DetailDigitFont, buy, dr.Request.ToString("#,#0.###;(#,#0.###);0")) = False Then Exit Sub

                            Else

                                If SharedData.AppConfig.Factor.Use2Unit Then
                                    ' CInt rounds half to even, so an odd height such as 9 becomes
                                    ' 4 for the top half, and the second line starts 4 lower.
                                    buy.Height = CInt(buy.Height / 2)
                                End If

                                If DrawText(gr, False, .DetailDigitFont, buy, dr.Request.ToString("#,#0.###;(#,#0.###);0")) = False Then Exit Sub

                                If SharedData.AppConfig.Factor.Use2Unit Then
                                    buy.Y += buy.Height
                                    If dr.IsValue2Null = False Then
                                        If DrawText(gr, False, .DetailDigitFont, buy, dr.Value2.ToString("#,#0.###;(#,#0.###);0")) = False Then Exit Sub
                                    End If
                                    buy.Y -= buy.Height
                                    buy.Height = .ItemHeight
                                End If

                            End If

                        End If

                        StrFormat.Alignment = StringAlignment.Near

                        '*************************************Write Description
                        If .DescriptionWidth > 1 Then
                            ' The description cell gives up Phmax × ZoomRatio to the code cell
                            ' when PrintAccCode is on, even for a row without a code, so the code
                            ' column keeps the same width on all rows.
                            buy.X = buy.Right
                            buy.Width = .DescriptionWidth
                            W -= .DescriptionWidth
                            digit = String.Empty

                            If SharedData.AppConfig.Factor.PrintAccCode AndAlso dr.IsOrderCodeNull = False Then

                                digit = dr.OrderCode

                                If SharedData.AppConfig.Factor.PrintAccCode = 1 AndAlso digit.LastIndexOf("-") > 0 Then
                                    digit = digit.Substring(Math.Min(digit.LastIndexOf("-") + 2, digit.Length))
                                End If

                                buy.Width -= Phmax * ZoomRatio

                            ElseIf SharedData.AppConfig.Factor.PrintAccCode Then

                                buy.Width -= Phmax * ZoomRatio

                            End If

                        End If

                        ' The item title is trimmed, and with PrintLastTitle it is shortened by
                        ' GetShortAccountName before any bracket handling.
                        Dim tt As String = dr.OrderTitle.Trim

                        If SharedData.AppConfig.Factor.PrintLastTitle Then tt = Common.GetShortAccountName(tt)

                        ' PrintForDarman moves a trailing "(…)" out of the title into its own
                        ' 35 × ZoomRatio cell on the left of the title. "Aspirin (A12)" prints
                        ' "A12" there and "Aspirin " as the title. A title without a closing
                        ' parenthesis, or without its opening one, gets a fixed placeholder there.
                        If SharedData.AppConfig.Factor.PrintForDarman Then

                            Dim bra As String
                            If tt.EndsWith(")") AndAlso tt.Contains("(") Then
                                Dim br As Integer = tt.LastIndexOf("(")
                                bra = tt.Substring(br + 1, tt.Length - br - 2)
                                tt = tt.Substring(0, br)
                            Else
                                bra = "ــــ"
                            End If

                            ' w1 is the title width left after the 35 × ZoomRatio cell. A
                            ' description width of 80 at ZoomRatio 1 gives a 35 cell followed by a
                            ' 45 title.
                            Dim w1 As Integer = buy.Width - 35 * ZoomRatio

                            buy.Width = 35 * ZoomRatio

                            StrFormat.Alignment = StringAlignment.Center

                            If DrawText(gr, False, .DetailTextFont, buy, bra) = False Then Exit Sub

                            buy.X = buy.Right
                            buy.Width = w1

                        End If

                        StrFormat.Alignment = StringAlignment.Near

                        ' With PrintAutoRowHeight, the row height is set to the measured height of
                        ' the title, allowing 8 extra units of width. This height can differ from
                        ' ItemHeight.
                        If SharedData.AppConfig.Factor.PrintAutoRowHeight Then
                            ms = gr.MeasureString(tt, .DetailTextFont, buy.Width + 8, StrFormat)
                            buy.Height = ms.Height
                        End If

                        If DrawText(gr, False, .DetailTextFont, buy, tt) = False Then Exit Sub

                        ' The code cell takes what the title left of DescriptionWidth, less the 35
                        ' cell under PrintForDarman. With DescriptionWidth 70 and Phmax 20, the
                        ' title gets 50 and the code 20. With PrintForDarman the title gets 15,
                        ' and 70 − 15 − 35 again leaves 20.
                        If SharedData.AppConfig.Factor.PrintAccCode AndAlso dr.IsOrderCodeNull = False Then

                            buy.X = buy.Right
                            buy.Width = .DescriptionWidth - buy.Width

                            If SharedData.AppConfig.Factor.PrintForDarman Then buy.Width -= 35 * ZoomRatio

                            StrFormat.Alignment = StringAlignment.Center

                            If DrawText(gr, False, .DetailDigitFont, buy, digit.Trim) = False Then Exit Sub

                        ElseIf SharedData.AppConfig.Factor.PrintAccCode Then

                            buy.X = buy.Right
                            buy.Width = .DescriptionWidth - buy.Width

                            If SharedData.AppConfig.Factor.PrintForDarman Then buy.Width -= 35 * ZoomRatio

                        End If

                        ' The remaining width W becomes the row-number cell. The number is printed
                        ' only when Even is set, although the cell is laid out either way.
                        StrFormat.Alignment = StringAlignment.Center

                        buy.X = buy.Right
                        buy.Width = W

                        If Even Then
                            If DrawText(gr, False, .DetailTextFont, buy, i) = False Then Exit Sub
                        End If

                        ' Rows advance by fixed slots from the page start. With
                        ' PrintAutoRowHeight, a line is drawn under the row's measured bottom, and
                        ' Y then moves by the difference between the measured height and
                        ' ItemHeight. A measured height of 12 with ItemHeight 8 starts the next
                        ' row 4 below its fixed slot.
                        buy.X = .DetailLoc.X
                        i += 1
                        If SharedData.AppConfig.Factor.PrintAutoRowHeight Then
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.ItemHeight, buy.X, buy.Bottom, .DetailLoc.Right, buy.Bottom)
                            buy.Y = .DetailLoc.Y + .DetailTitleHeight + ((i - ind) * .ItemHeight)
                            buy.Y = buy.Bottom - .ItemHeight
                        Else
                            buy.Y = .DetailLoc.Y + .DetailTitleHeight + ((i - ind) * .ItemHeight)
                        End If

                    End While

                    ' The invoice-level discount is a percentage of summary or a fixed amount. Tax
                    ' and haml follow the same pattern, and Math.Round on Decimal rounds half to
                    ' even. With summary 1,000,000 and a 10 percent discount, SumDiscont is
                    ' 100,000. A 9 percent Avarez with AvarezAfterDiscont gives 81,000, and
                    ' 900,000 taxed without it gives 90,000.
                    If FactorRow.DiscontIsPercent Then
                        SumDiscont += Math.Round(FactorRow.Discont * summary / 100)
                    Else
                        SumDiscont += FactorRow.Discont
                    End If

                    If Not FactorRow.IsAvarezIsPercentNull Then
                        If FactorRow.AvarezIsPercent Then
                            sumMaliat += Math.Round((summary - IIf(SharedData.AppConfig.Factor.AvarezAfterDiscont, SumDiscont, 0)) * FactorRow.Avarez / 100)
                        Else
                            sumMaliat += FactorRow.Avarez
                        End If
                    End If

                    If Not FactorRow.IsHamlIsPercentNull Then
                        If FactorRow.HamlIsPercent Then
                            sumFHaml = Math.Round(FactorRow.Haml * summary / 100)
                        Else
                            sumFHaml = FactorRow.Haml
                        End If
                    End If

                    If FactorRow.IsPrePaymentNull Then
                        PrePay = 0
                    Else
                        PrePay = FactorRow.PrePayment
                    End If

                    ' Without haml, Total = summary − discount + tax + haml − prepayment. With the
                    ' numbers above, a fixed haml of 20,000 and a prepayment of 50,000, that is
                    ' 951,000. With haml, the sum of the rows' GrandTotal replaces summary, and
                    ' sumMaliat is left out of the formula.
                    If haml Then
                        Total = summaryGand - SumDiscont + sumFHaml - PrePay
                    Else
                        Total = summary - SumDiscont + sumMaliat + sumFHaml - PrePay
                    End If

                    StrFormat.Alignment = StringAlignment.Near

                    ' This condition equals IsLastPage. It gates the payment-type boxes, the
                    ' summary amounts, the amount in words and the description.
                    If pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then

                        ' The payment-type boxes are drawn when the preview highlights them or
                        ' when SellTypeLoc overlaps the summary area.
                        If (IsScreen AndAlso ActiveItem = ActiveItems.SellType) OrElse .SellTypeLoc.IntersectsWith(.SummaryLoc) = True Then

                            ' The cash box is a 5 × 5 square at the right end of SellTypeLoc,
                            ' centred vertically. For X 100, width 60 and height 9, the box sits
                            ' at X 155 and moves down 2. Its caption spans X 140 to 155, and the
                            ' second box sits at X 135.
                            buy = .SellTypeLoc
                            buy.X = buy.Right - 5
                            buy.Width = 5
                            buy.Y += (buy.Height - 5) / 2
                            buy.Height = 5

                            DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy)

                            ' The cash box gets an X when PayType is True. The second box gets an
                            ' X when PayType is False and PayTime is present and below 9999; the
                            ' non-short-circuit And evaluates both sides.
                            If FactorRow.PayType Then
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy.Left, buy.Top, buy.Right, buy.Bottom)
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy.Left, buy.Bottom, buy.Right, buy.Top)
                            End If

                            buy = .SellTypeLoc
                            buy.X += buy.Width - 20
                            buy.Width = 15

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, .ValueFont, buy, "نقدی") = False Then Exit Sub

                            buy = .SellTypeLoc

                            ' The second box and its text need SellTypeLoc wider than 25. For
                            ' PayTime between 1 and 9998 the day count is appended to the text, so
                            ' 30 adds " 30 " followed by the fixed suffix.
                            If buy.Width > 25 Then

                                buy.X = buy.Right - 25
                                buy.Y += (buy.Height - 5) / 2
                                buy.Width = 5
                                buy.Height = 5

                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy)

                                If FactorRow.PayType = False And (Not FactorRow.IsPayTimeNull AndAlso FactorRow.PayTime < 9999) Then
                                    DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy.Left, buy.Top, buy.Right, buy.Bottom)
                                    DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, buy.Left, buy.Bottom, buy.Right, buy.Top)
                                End If

                                buy = .SellTypeLoc
                                buy.Width = buy.Width - 25

                                digit = "غیر نقدی"

                                If Not FactorRow.IsPayTimeNull AndAlso FactorRow.PayTime > 0 AndAlso FactorRow.PayTime < 9999 Then digit &= " " & FactorRow.PayTime.ToString & " روزه"

                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellType, .ValueFont, buy, digit, .SummaryLoc) = False Then Exit Sub

                            End If

                        End If

                        ' The summary values are drawn in SummaryDigitFont, clipped to SummaryLoc.
                        ' The discount-total field shows sumDiscontFRows, which stays zero unless
                        ' haml is set.
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Sum, .SummaryDigitFont, .SumLoc, summary.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Avarez, .SummaryDigitFont, .AvarezLoc, sumMaliat.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Haml, .SummaryDigitFont, .HamlLoc, sumFHaml.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Discont, .SummaryDigitFont, .DiscontLoc, SumDiscont.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DiscontTotal, .SummaryDigitFont, .DiscontTotalLoc, sumDiscontFRows.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub

                        If SharedData.AppConfig.Factor.ShowPrePayment Then
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.PrePay, .SummaryDigitFont, .PrePayLoc, PrePay.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Payable, .PayableDigitFont, .PayableLoc, Total.ToString(NumFormat), .SummaryLoc) = False Then Exit Sub

                        ' The amount in words is Num2Alphabet(Total) followed by PriceUnit. The
                        ' leading caption is added only when the format is not PrePrinted.
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.PayableAlphabet, .PayableAlphabetFont, .PayableAlphabetLoc, IIf(ft <> AccConfigurationValues.FactorFormatType.PrePrinted, "مبلغ به حروف: ", "") _
                        & FenletorLib.Tools.Num2Alphabet(Total) & " " & SharedData.AppConfig.Company.PriceUnit) = False Then Exit Sub

                        StrFormat.LineAlignment = StringAlignment.Near

                        Dim descr = FactorRow.Description.Trim

                        ' PrintBuyerRemainder is a bit set. Bit 1 enables the remainder text, bit
                        ' 16 subtracts Total from BuyerCredit, bit 2 puts the text before the
                        ' description instead of after it, and bit 8 adds a line break when the
                        ' description is not empty. The value 11 with credit 500 prints the credit
                        ' text with "500" on its own line above the description. A zero remainder
                        ' adds nothing.
                        If (SharedData.AppConfig.Factor.PrintBuyerRemainder And 1) = 1 Then

                            Dim sumRem = FactorRow.BuyerCredit

                            If (SharedData.AppConfig.Factor.PrintBuyerRemainder And 16) = 16 Then
                                sumRem -= Total
                            End If

                            Dim remText As String

                            If sumRem > 0 Then
                                remText = SharedData.AppConfig.Factor.PrintBuyerRemCreditText.Replace(Language.StandardText("«مبلغ»"), sumRem.ToString("N0"))
                            ElseIf sumRem < 0 Then
                                remText = SharedData.AppConfig.Factor.PrintBuyerRemDebitText.Replace(Language.StandardText("«مبلغ»"), (-sumRem).ToString("N0"))
                            Else
                                remText = String.Empty
                            End If

                            If (SharedData.AppConfig.Factor.PrintBuyerRemainder And 2) = 2 Then

                                If descr.Length > 0 AndAlso (SharedData.AppConfig.Factor.PrintBuyerRemainder And 8) = 8 Then remText &= vbNewLine

                                descr = remText & descr

                            Else

                                If descr.Length > 0 AndAlso (SharedData.AppConfig.Factor.PrintBuyerRemainder And 8) = 8 Then remText = vbNewLine & remText

                                descr &= remText

                            End If
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Description, .DescriptionFont, .DescriptionLoc, descr) = False Then Exit Sub

                    End If

                    ' Multi-page invoices get a footer made of the selected page text and
                    ' lblPageCount. It is measured in DetailTextFont and drawn far-aligned in a
                    ' full-margin-width strip that ends at Margin.Bottom.
                    If pageCount > 1 Then

                        StrFormat.Alignment = StringAlignment.Far

                        buy.X = 0

                        ms = gr.MeasureString(String.Format("{0} {1}", cbPageNumber.SelectedItem, lblPageCount.Text), .DetailTextFont)

                        buy.Height = ms.Height
                        buy.Width = .Margin.Width
                        buy.Y = .Margin.Bottom - buy.Height

                        If DrawText(gr, False, .DetailTextFont, buy, cbPageNumber.SelectedItem & " " & lblPageCount.Text) = False Then Exit Sub

                    End If

                    StrFormat.LineAlignment = StringAlignment.Near

                    ' Frames, grid, column titles and fixed labels are drawn only for formats that
                    ' are not pre-printed. ms measures the vertical block title once, and its
                    ' height sets the thickness of the title bands.
                    If ft <> AccConfigurationValues.FactorFormatType.PrePrinted Then
                        ms = gr.MeasureString("مشخصات فروشنده", .VerticalTitleFont, 1000, StrFormat)

                        If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSeller Then
                            If Not SharedData.AppConfig.Factor.PrintForDarman Then
                                ' With PrintSellerBuyerAlone, the title is a filled band across
                                ' the top of the block and the body is framed beneath it.
                                ' Otherwise a filled band of the same thickness runs down the
                                ' block's right edge, separated by a vertical line.
                                If SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                                    buy = .SellerLoc
                                    buy.Height = ms.Height
                                    DrawRectangleFill(gr, buy)
                                    DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Seller, buy)
                                    buy = .SellerLoc
                                    buy.Y += ms.Height
                                    buy.Height -= ms.Height
                                    DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Seller, buy)
                                Else
                                    buy = .SellerLoc
                                    buy.X += buy.Width - ms.Height
                                    buy.Width = ms.Height
                                    DrawRectangleFill(gr, buy)
                                    DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Seller, .SellerLoc)
                                    DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.Seller, buy.Left, buy.Top, buy.Left, buy.Bottom)
                                End If
                            End If
                        End If

                        If Not SharedData.AppConfig.Factor.PrintForDarman Then
                            If SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                                buy = .BuyerLoc
                                buy.Height = ms.Height
                                DrawRectangleFill(gr, buy)
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Buyer, buy)
                                buy = .BuyerLoc
                                buy.Y += ms.Height
                                buy.Height -= ms.Height
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Buyer, buy)
                            Else
                                buy = .BuyerLoc
                                buy.X += buy.Width - ms.Height
                                buy.Width = ms.Height
                                DrawRectangleFill(gr, buy)
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Buyer, .BuyerLoc)
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.Buyer, buy.Left, buy.Top, buy.Left, buy.Bottom)
                            End If
                        End If

                        ' lastLineY records the last horizontal grid line drawn. The dimension and
                        ' description separators stop there instead of at the table bottom.
                        Dim lastLineY As Integer = .DetailLoc.Bottom
                        buy = .DetailLoc

                        If .DetailLoc.Height > .DetailTitleHeight Then
                            buy.Height = .DetailTitleHeight
                            DrawRectangleFill(gr, buy)
                            DrawRectangle(gr, False, .DetailLoc)
                            buy = .DetailLoc
                            buy.Y += .DetailTitleHeight
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DetailTitleHeight, buy.Left, buy.Y, buy.Right, buy.Y)
                            buy.Y += .ItemHeight
                            buy.Height = .ItemHeight

                            ' Horizontal lines are drawn at intervals of ItemHeight. With
                            ' PrintAutoRowHeight only the final line near the bottom is drawn
                            ' here, because the rows drew their own lines.
                            While buy.Y <= .DetailLoc.Bottom
                                If Not SharedData.AppConfig.Factor.PrintAutoRowHeight OrElse buy.Y + .ItemHeight > .DetailLoc.Bottom Then
                                    DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.ItemHeight, buy.Left, buy.Y, buy.Right, buy.Y)
                                End If
                                lastLineY = buy.Y
                                buy.Y += .ItemHeight

                                If SharedData.AppConfig.Factor.ShowSumAllPage OrElse pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then
                                    ' On a sum page with haml, the loop stops on reaching the last
                                    ' slot and writes the sum label there. It starts after the
                                    ' amount, unit, dimension, Zowj and quantity columns and is
                                    ' far-aligned. The zero-width joiner after the label keeps its
                                    ' trailing spaces from being trimmed.
                                    If haml AndAlso buy.Y > .DetailLoc.Bottom - .ItemHeight + 1 Then
                                        buy.X = 0
                                        buy.Width = .DetailLoc.Width
                                        ' An extra line at the top of the sum slot is drawn when
                                        ' the grid position lands inside that slot. With bottom
                                        ' 250 and ItemHeight 8, a position of 246 draws a line at
                                        ' 242. A position of 250 draws no extra line, because the
                                        ' grid already drew 242.
                                        If buy.Y - .ItemHeight + 1 < .DetailLoc.Bottom - .ItemHeight Then
                                            buy.Y = .DetailLoc.Bottom - .ItemHeight
                                            DrawLine(gr, False, buy.Left, buy.Y, buy.Right, buy.Y)
                                        End If
                                        buy.Y = .DetailLoc.Bottom - .ItemHeight
                                        buy.Height = .ItemHeight
                                        buy.Width = IIf(haml, .GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth, 0)
                                        buy.Width = .DetailLoc.Width - IIf(haml, .GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth, 0)
                                        StrFormat.LineAlignment = StringAlignment.Center
                                        buy.X = .GrandTotalWidth + .MaliatAvarezWidth + .DiscontTotalWidth + .DiscontWidth + .DetailHamlWidth + .TotalPriceWidth + .NetPriceWidth + .UnitWidth + .WidthWidth + .LenghtWidth + .HeighWidth + .ZowjKolWidth + .ZowjInUnitLineWidth + .ValueWidth
                                        StrFormat.Alignment = StringAlignment.Far
                                        DrawText(gr, False, .SummaryTextFont, buy, "   جمــع كــــل:   " & ChrW(&H200C))
                                        Exit While
                                    End If
                                End If
                            End While
                        End If

                        ' Column separators are laid out the same way as the cells. On screen a
                        ' separator is drawn even for a column of width 0 or 1, where it falls on
                        ' the previous boundary, so the designer can still highlight it.
                        buy.X = 0
                        buy.Width = 0

                        If haml Then
                            If IsScreen OrElse .GrandTotalWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .GrandTotalWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.GrandTotalLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                            End If
                            If IsScreen OrElse .MaliatAvarezWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .MaliatAvarezWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.MaliatAvarezLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                            End If
                            If IsScreen OrElse .DiscontTotalWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .DiscontTotalWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DiscontTotalLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                            End If
                            If IsScreen OrElse .DiscontWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .DiscontWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DiscontLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                            End If
                            If SharedData.AppConfig.Factor.UseHaml Then
                                If IsScreen OrElse .DetailHamlWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .DetailHamlWidth
                                    DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DetailHamlLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                                End If
                            End If
                        End If

                        If IsScreen OrElse .TotalPriceWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .TotalPriceWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.TotalPriceLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                        End If

                        If IsScreen OrElse .NetPriceWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .NetPriceWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.NetPriceLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                        End If

                        If SharedData.AppConfig.Factor.SellingType <> 1 Then
                            buy.X = buy.Right
                            buy.Width = .UnitWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.UnitLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)

                            ' For SellingType 2, a half-height line spans the three dimension
                            ' columns under their shared title. The width and length separators
                            ' start below it, while the last separator runs from the table top.
                            If SharedData.AppConfig.Factor.SellingType = 2 Then
                                buy.Height = CInt(.DetailTitleHeight / 2)
                                buy.Y += buy.Height
                                buy.X = buy.Right
                                buy.Width = .WidthWidth + .LenghtWidth + .HeighWidth
                                DrawLine(gr, False, buy.Left, .DetailLoc.Top + buy.Height, buy.Right, .DetailLoc.Top + buy.Height)
                                buy.Width = .WidthWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.WidthLine, buy.Right, .DetailLoc.Top + buy.Height, buy.Right, lastLineY)
                                buy.X = buy.Right
                                buy.Width = .LenghtWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.LenghtLine, buy.Right, .DetailLoc.Top + buy.Height, buy.Right, lastLineY)
                                buy.X = buy.Right
                                buy.Width = .HeighWidth
                                DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.HeighLine, buy.Right, .DetailLoc.Top, buy.Right, lastLineY)
                            End If
                        Else
                            buy.X = buy.Right
                            buy.Width = .ZowjKolWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.ZowjKolLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                            buy.X = buy.Right
                            buy.Width = .ZowjInUnitLineWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.ZowjInUnitLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                        End If

                        If IsScreen OrElse .ValueWidth > 1 Then
                            buy.X = buy.Right
                            buy.Width = .ValueWidth
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.ValueLine, buy.Right, .DetailLoc.Top, buy.Right, .DetailLoc.Bottom)
                        End If

                        ' The description separators leave room for the 35 cell under
                        ' PrintForDarman and for the Phmax code cell. The code cell's right edge
                        ' is drawn only when Phmax is positive.
                        If SharedData.AppConfig.Factor.PrintForDarman Then
                            buy.X = buy.Right
                            buy.Width = 35 * ZoomRatio
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DescriptionLine, buy.Right, .DetailLoc.Top, buy.Right, lastLineY)
                            buy.X = buy.Right
                            buy.Width = .DescriptionWidth - 35 * ZoomRatio - Phmax * ZoomRatio
                        Else
                            buy.X = buy.Right
                            buy.Width = .DescriptionWidth - Phmax * ZoomRatio
                        End If

                        DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DescriptionLine, buy.Right, .DetailLoc.Top, buy.Right, lastLineY)

                        If Phmax > 0 Then
                            buy.X = buy.Right
                            buy.Width = Phmax * ZoomRatio
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.DescriptionLine, buy.Right, .DetailLoc.Top, buy.Right, lastLineY)
                        End If

                        ' On the last page the summary is framed and divided at SumWidth. The
                        ' payable box is framed when highlighted or when it overlaps the summary.
                        If pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then
                            DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Summary, .SummaryLoc)
                            DrawLine(gr, IsScreen AndAlso ActiveItem = ActiveItems.SumLine, .SumWidth, .SummaryLoc.Top, .SumWidth, .SummaryLoc.Bottom)
                            If (IsScreen AndAlso ActiveItem = ActiveItems.Payable) OrElse .PayableLoc.IntersectsWith(.SummaryLoc) Then
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.Payable, .PayableLoc)
                            End If
                        End If

                        ' Signature boxes appear on the last page, or on every page with
                        ' ShowSignAllPage, and need PrintSignBox unless the preview highlights
                        ' them.
                        If SharedData.AppConfig.Factor.ShowSignAllPage OrElse pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then
                            If SharedData.AppConfig.Factor.PrintSignBox OrElse (IsScreen AndAlso ActiveItem = ActiveItems.SellerSign) Then
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerSign, .SellerSignLoc)
                            End If
                            If SharedData.AppConfig.Factor.PrintSignBox OrElse (IsScreen AndAlso ActiveItem = ActiveItems.BuyerSign) Then
                                DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerSign, .BuyerSignLoc)
                            End If
                        End If

                        ' In the side-band layout the block titles are written vertically. The Xor
                        ' after both titles clears the vertical flag again.
                        If Not SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                            StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionVertical
                        End If

                        StrFormat.Alignment = StringAlignment.Center
                        StrFormat.LineAlignment = StringAlignment.Center

                        If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSeller Then
                            If Not SharedData.AppConfig.Factor.PrintForDarman Then
                                buy = .SellerLoc
                                If SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                                    buy.Height = ms.Height
                                Else
                                    buy.X += buy.Width - ms.Height
                                    buy.Width = ms.Height
                                End If
                                ' A block title is drawn when the band runs across the top, or
                                ' when the side band is taller than 15, so that the vertical text
                                ' fits.
                                If SharedData.AppConfig.Factor.PrintSellerBuyerAlone OrElse buy.Height > 15 Then
                                    If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerName, .VerticalTitleFont, buy, "مشخصات فروشنده") = False Then Exit Sub
                                End If
                            End If
                        End If

                        If Not SharedData.AppConfig.Factor.PrintForDarman Then
                            buy = .BuyerLoc
                            If SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                                buy.Height = ms.Height
                            Else
                                buy.X += buy.Width - ms.Height
                                buy.Width = ms.Height
                            End If
                            If SharedData.AppConfig.Factor.PrintSellerBuyerAlone OrElse buy.Height > 15 Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerName, .VerticalTitleFont, buy, "مشخصات خریدار") = False Then Exit Sub
                            End If
                        End If

                        If Not SharedData.AppConfig.Factor.PrintSellerBuyerAlone Then
                            StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionVertical
                        End If

                        ' The logo bytes are decoded once and cached, with their stream kept open,
                        ' the same way as the header image.
                        If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerLogo Then
                            If .LogoImg IsNot Nothing Then
                                If LogoPictureBytes Is Nothing Then
                                    LogoPictureBytes = New MemoryStream(.LogoImg)
                                    logoImage = Image.FromStream(LogoPictureBytes)
                                End If
                                If DrawImage(gr, IsScreen AndAlso ActiveItem = ActiveItems.Logo, .LogoLoc, logoImage) = False Then Exit Sub
                            End If
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Title, .TitleFont, .TitleLoc, Common.FactorFormName(DefineType, 1)) = False Then Exit Sub

                        StrFormat.Alignment = StringAlignment.Far

                        ' The number label text comes from My.Settings.FactorSerial instead of a
                        ' fixed string.
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.NumberLbl, .LableFont, .NumberLblLoc, My.Settings.FactorSerial) = False Then Exit Sub

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DateOfLbl, .LableFont, .DateLblLoc, "تاریخ: ") = False Then Exit Sub

                        ' With PrintForDarman, a second label goes below the date label, three
                        ' times its width, beside the ShomShenas value drawn earlier.
                        If SharedData.AppConfig.Factor.PrintForDarman Then
                            r = .DateLblLoc
                            r.Y += .DateLblLoc.Height * 1.1
                            r.Width *= 3
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DateOfLbl, .LableFont, r, "شماره شناسنامه شركت:") = False Then Exit Sub
                        End If

                        If SharedData.AppConfig.Factor.PrintTaxs Then
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxStatusLbl, .LableFont, .TaxStatusLblLoc, "وضعیت ارسال به مودیان: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxidLbl, .LableFont, .TaxidLblLoc, "شماره مالیاتی: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.IrTaxidLbl, .LableFont, .IrTaxidLblLoc, "شماره مرجع مالیاتی: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.IrTaxNumLbl, .LableFont, .IrTaxNumLblLoc, "شماره مرجع: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxRefLbl, .LableFont, .TaxRefLblLoc, "شماره ارجاء دریافتی: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxFormTypeLbl, .LableFont, .TaxFormTypeLblLoc, "موضوع صورتحساب: ") = False Then Exit Sub
                        End If

                        If SharedData.AppConfig.Factor.PrintFormNums Then
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TolidAzLbl, .LableFont, .TolidAzLblLoc, "تولید شده از: ") = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TolidLbl, .LableFont, .TolidLblLoc, "فرم تولید شده: ") = False Then Exit Sub
                        End If

                        If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSeller Then
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTitlelbl, .LableFont, .SellerTitleLblLoc, "نام شخص حقیقی/حقوقی:", .SellerLoc) = False Then Exit Sub

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerAccNo Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFinancialCodeLbl, .LableFont, .SellerFinancialCodeLblLoc, "شماره اقتصادی:", .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerTel Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerTelLbl, .LableFont, .SellerTelLblLoc, "تلفن:", .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerFax Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerFaxLbl, .LableFont, .SellerFaxLblLoc, "نمابر:", .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerAddress Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerAddressLbl, .LableFont, .SellerAddressLblLoc, "نشانی:", .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerEmail Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerEmailLbl, .LableFont, .SellerEmailLblLoc, SharedData.AppConfig.Factor.SellerEmailName, .SellerLoc) = False Then Exit Sub
                            End If

                            If DefineFactor OrElse SharedData.AppConfig.Factor.PrintSellerEmail Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerWebLbl, .LableFont, .SellerWebLblLoc, SharedData.AppConfig.Factor.SellerSiteName, .SellerLoc) = False Then Exit Sub
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerShenasLbl, .LableFont, .SellerShenasLblLoc, "شناسه/شماره ملی:", .SellerLoc) = False Then Exit Sub
                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerPostiLbl, .LableFont, .SellerPostiLblLoc, "کد پستی:", .SellerLoc) = False Then Exit Sub
                        End If

                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTitleLbl, .LableFont, .BuyerTitleLblLoc, "نام شخص حقیقی/حقوقی:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFinancialCodeLbl, .LableFont, .BuyerFinancialCodeLblLoc, "شماره اقتصادی:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerTelLbl, .LableFont, .BuyerTelLblLoc, "تلفن:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerFaxLbl, .LableFont, .BuyerFaxLblLoc, "نمابر:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerAddressLbl, .LableFont, .BuyerAddressLblLoc, "نشانی:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerEmailLbl, .LableFont, .BuyerEmailLblLoc, SharedData.AppConfig.Factor.BuyerEmailName, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerWebLbl, .LableFont, .BuyerWebLblLoc, SharedData.AppConfig.Factor.BuyerSiteName, .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerShenasLbl, .LableFont, .BuyerShenasLblLoc, "شناسه/شماره ملی:", .BuyerLoc) = False Then Exit Sub
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerPostiLbl, .LableFont, .BuyerPostiLblLoc, "کد پستی:", .BuyerLoc) = False Then Exit Sub

                        ' With PrintRial, the price unit is added in parentheses to the money
                        ' column titles and to the payable label.
                        Dim priceUnitText As String = ""

                        If SharedData.AppConfig.Factor.PrintRial Then priceUnitText = " (" & SharedData.AppConfig.Company.PriceUnit & ")"

                        StrFormat.LineAlignment = StringAlignment.Center
                        StrFormat.Alignment = StringAlignment.Center

                        ' The title row is drawn only when the table is taller than its title. h
                        ' tracks the width left over, which becomes the row-number title, and the
                        ' columns are placed in the same order as the rows.
                        If .DetailLoc.Height > .DetailTitleHeight Then

                            StrFormat.Alignment = StringAlignment.Center
                            Dim h As Integer = .DetailLoc.Width
                            buy = .DetailLoc
                            buy.Height = .DetailTitleHeight
                            buy.Width = 0
                            If haml Then
                                If .GrandTotalWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .GrandTotalWidth
                                    h -= .GrandTotalWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, "جمع مبلغ کل بعلاوه جمع مالیات و عوارض" & priceUnitText) = False Then Exit Sub
                                End If
                                If .MaliatAvarezWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .MaliatAvarezWidth
                                    h -= .MaliatAvarezWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, "جمع مالیات و عوارض" & priceUnitText) = False Then Exit Sub
                                End If

                                If .DiscontTotalWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .DiscontTotalWidth
                                    h -= .DiscontTotalWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, IIf(SharedData.AppConfig.Factor.UseHaml, "مبلغ کل پس از کسورات و اضافات", "مبلغ کل پس از تخفیف") + priceUnitText) = False Then Exit Sub
                                End If

                                If .DiscontWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .DiscontWidth
                                    h -= .DiscontWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, "مبلغ تخفیف") = False Then Exit Sub
                                End If

                                If SharedData.AppConfig.Factor.UseHaml AndAlso .DetailHamlWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .DetailHamlWidth
                                    h -= .DetailHamlWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.ItemHamlText) = False Then Exit Sub
                                End If

                            End If

                            If .TotalPriceWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .TotalPriceWidth
                                h -= .TotalPriceWidth
                                If DrawText(gr, False, .DetailTitleFont, buy, "مبلغ كل" & priceUnitText) = False Then Exit Sub
                            End If

                            If .NetPriceWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .NetPriceWidth
                                h -= .NetPriceWidth
                                If DrawText(gr, False, .DetailTitleFont, buy, "مبلغ واحد" & priceUnitText) = False Then Exit Sub
                            End If

                            If SharedData.AppConfig.Factor.SellingType <> 1 Then

                                If .UnitWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .UnitWidth
                                    h -= .UnitWidth
                                    ' With both unit options set, the unit title is the first
                                    ' row's Unit2Name, or a fixed text when there are no rows or
                                    ' that name is null.
                                    If SharedData.AppConfig.Factor.Use2Unit AndAlso SharedData.AppConfig.Factor.UniqueUnit Then
                                        If rws.Length > 0 AndAlso Not rws(0).IsUnit2NameNull Then
                                            If DrawText(gr, False, .DetailTitleFont, buy, rws(0).Unit2Name) = False Then Exit Sub
                                        Else
                                            If DrawText(gr, False, .DetailTitleFont, buy, "واحد ۲") = False Then Exit Sub
                                        End If
                                    Else
                                        If DrawText(gr, False, .DetailTitleFont, buy, "واحد" & IIf(SharedData.AppConfig.Factor.Use2Unit, vbNewLine & "واحد 2", "")) = False Then Exit Sub
                                    End If
                                End If

                                ' The unit title uses the full title height, while the dimension
                                ' group title below it takes the top half. Its three sub-titles
                                ' share the bottom half before the height is restored.
                                buy.Height = CInt(buy.Height / 2)

                                If SharedData.AppConfig.Factor.SellingType = 2 Then

                                    buy.X = buy.Right
                                    buy.Width = .WidthWidth + .LenghtWidth + .HeighWidth
                                    h -= .WidthWidth + .LenghtWidth + .HeighWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.DimentionText) = False Then Exit Sub
                                    buy.Y = buy.Y + buy.Height

                                    If .WidthWidth > 1 Then
                                        buy.X = buy.Left
                                        buy.Width = .WidthWidth
                                        h -= .WidthWidth
                                        If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.WidthText) = False Then Exit Sub
                                    End If

                                    If .LenghtWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .LenghtWidth
                                        h -= .LenghtWidth
                                        If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.LenghtText) = False Then Exit Sub
                                    End If

                                    If .HeighWidth > 1 Then
                                        buy.X = buy.Right
                                        buy.Width = .HeighWidth
                                        h -= .HeighWidth
                                        If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.HeightText) = False Then Exit Sub
                                    End If

                                    buy.Height = .DetailTitleHeight
                                    buy.Y = .DetailLoc.Top
                                End If

                            Else

                                If .ZowjKolWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .ZowjKolWidth
                                    h -= .ZowjKolWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.ZowjText & " كل") = False Then Exit Sub
                                End If
                                If .ZowjInUnitLineWidth > 1 Then
                                    buy.X = buy.Right
                                    buy.Width = .ZowjInUnitLineWidth
                                    h -= .ZowjInUnitLineWidth
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.ZowjText & " در " & SharedData.AppConfig.Factor.MainUnitText) = False Then Exit Sub
                                End If
                            End If
                            buy.Height = .DetailTitleHeight

                            If .ValueWidth > 1 Then
                                buy.X = buy.Right
                                buy.Width = .ValueWidth
                                h -= .ValueWidth
                                If SharedData.AppConfig.Factor.Use2Unit AndAlso SharedData.AppConfig.Factor.UniqueUnit AndAlso rws.Length > 0 Then
                                    ' The quantity title names the first row's unit, as the
                                    ' unit column title does; with no rows it keeps the plain title.
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.ValueText & vbNewLine & "(" & rws(0).UnitName & ")") = False Then Exit Sub
                                Else
                                    If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.ValueText & IIf(SharedData.AppConfig.Factor.Use2Unit, vbNewLine & SharedData.AppConfig.Factor.ValueText & " 2", "")) = False Then Exit Sub
                                End If
                            End If

                            If SharedData.AppConfig.Factor.PrintForDarman Then

                                buy.X = buy.Right
                                buy.Width = 35 * ZoomRatio
                                h -= 35 * ZoomRatio

                                If DrawText(gr, False, .DetailTitleFont, buy, "كد ثبت") = False Then Exit Sub

                                buy.X = buy.Right
                                buy.Width = .DescriptionWidth - Phmax * ZoomRatio - 35 * ZoomRatio
                                h -= .DescriptionWidth - Phmax * ZoomRatio - 35 * ZoomRatio

                                If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.TitleText) = False Then Exit Sub

                            Else

                                buy.X = buy.Right
                                buy.Width = .DescriptionWidth - Phmax * ZoomRatio
                                h -= .DescriptionWidth - Phmax * ZoomRatio

                                If DrawText(gr, False, .DetailTitleFont, buy, SharedData.AppConfig.Factor.TitleText) = False Then Exit Sub

                            End If

                            If SharedData.AppConfig.Factor.PrintAccCode Then

                                buy.X = buy.Right
                                buy.Width = Phmax * ZoomRatio
                                h -= Phmax * ZoomRatio

                                If DrawText(gr, False, .DetailTitleFont, buy, "كد كالا") = False Then Exit Sub

                            End If

                            ' The row-number title gets the remaining width h. Below 10 it is
                            ' written vertically, and the vertical flag is cleared right after.
                            buy.X = buy.Right
                            buy.Width = h

                            If h < 10 Then
                                StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionVertical
                                If DrawText(gr, False, .DetailTitleFont, buy, "ردیف") = False Then Exit Sub
                                StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionVertical
                            Else
                                If DrawText(gr, False, .DetailTitleFont, buy, "ردیف") = False Then Exit Sub
                            End If

                        End If

                        StrFormat.Alignment = StringAlignment.Far

                        ' The summary labels, the payment-type label and the description label are
                        ' drawn on the last page only, far-aligned.
                        If pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then

                            ' With PrintSum, the quantity total is drawn. With two units, the
                            ' second-unit total is added after a joining word, and UniqueUnit adds
                            ' unit names taken from the first row.
                            If SharedData.AppConfig.Factor.PrintSum Then

                                If SharedData.AppConfig.Factor.Use2Unit Then

                                    If SharedData.AppConfig.Factor.UniqueUnit AndAlso rws.Length > 0 Then
                                        ' The quantity totals leave out rows marked as
                                        ' services, and the unit names come from the first
                                        ' row, so an invoice without rows gets none.
                                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.ValueSum, .ValueFont, .ValueSumLoc, "جمع: " & sumValue2Body.ToString("#,#0.###;(#,#0.###);0") & " " & rws(0).UnitName & " معادل " & sumValue2Line.ToString("#,#0.###;(#,#0.###);0") & " " & rws(0).Unit2Name, .SummaryLoc) = False Then Exit Sub
                                    Else
                                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.ValueSum, .ValueFont, .ValueSumLoc, "جمع: " & sumValue2Body.ToString("#,#0.###;(#,#0.###);0") & " معادل " & sumValue2Line.ToString("#,#0.###;(#,#0.###);0"), .SummaryLoc) = False Then Exit Sub
                                    End If

                                Else

                                    If SharedData.AppConfig.Factor.UniqueUnit AndAlso rws.Length > 0 Then
                                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.ValueSum, .ValueFont, .ValueSumLoc, "جمع: " & sumValue2Body.ToString("#,#0.###;(#,#0.###);0") & " " & rws(0).UnitName, .SummaryLoc) = False Then Exit Sub
                                    Else
                                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.ValueSum, .ValueFont, .ValueSumLoc, "جمع: " & sumValue2Body.ToString("#,#0.###;(#,#0.###);0"), .SummaryLoc) = False Then Exit Sub
                                    End If

                                End If
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellTypeLbl, .LableFont, .SellTypeLblLoc, "شرایط فروش:", .SummaryLoc) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SumLbl, .SummaryTextFont, .SumLblLoc, "جمـع:", .SummaryLoc) = False Then Exit Sub

                            p = "جمع با تخفیف:"

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DiscontTotalLbl, .SummaryTextFont, .DiscontTotalLblLoc, p, .SummaryLoc) = False Then Exit Sub

                            If haml Then
                                p = "مالیات و عوارض:"
                                ' Percentages print with the format "#.#####", so 9 prints "9" and
                                ' 0.5 prints ".5", because the leading digit is optional. Both
                                ' branches build the same label.
                                If Not FactorRow.IsAvarezIsPercentNull AndAlso FactorRow.AvarezIsPercent Then p = "مالیات و عوارض (" & FactorRow.Avarez.ToString("#.#####") & "%):"
                            Else
                                p = "مالیات و عوارض:"
                                If Not FactorRow.IsAvarezIsPercentNull AndAlso FactorRow.AvarezIsPercent Then p = "مالیات و عوارض (" & FactorRow.Avarez.ToString("#.#####") & "%):"
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.AvarezLbl, .SummaryTextFont, .AvarezLblLoc, p, .SummaryLoc) = False Then Exit Sub

                            p = "اضافات و هزینه حمل:"

                            If Not FactorRow.IsHamlIsPercentNull AndAlso FactorRow.HamlIsPercent Then p = "اضافات و هزینه حمل (" & FactorRow.Haml.ToString("#.#####") & "%):"

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.HamlLbl, .SummaryTextFont, .HamlLblLoc, p, .SummaryLoc) = False Then Exit Sub

                            If SharedData.AppConfig.Factor.ShowPrePayment Then
                                p = "بیعانه:"
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.PrePayLbl, .SummaryTextFont, .PrePayLblLoc, p, .SummaryLoc) = False Then Exit Sub
                            End If

                            If haml Then
                                p = "سایر كسور:"
                                If FactorRow.DiscontIsPercent Then p = "سایر كسور (" & FactorRow.Discont.ToString("#.#####") & "%):"
                            Else
                                p = "كسورات و تخفیف:"
                                If FactorRow.DiscontIsPercent Then p = "كسورات و تخفیف (" & FactorRow.Discont.ToString("#.#####") & "%):"
                            End If

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DiscontLbl, .SummaryTextFont, .DiscontLblLoc, p, .SummaryLoc) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.PayableLbl, .PayableTextFont, .PayableLblLoc, "مبلغ قابل پرداخت" & priceUnitText & ":", .SummaryLoc) = False Then Exit Sub

                            DrawRectangle(gr, IsScreen AndAlso ActiveItem = ActiveItems.PayableAlphabet, .PayableAlphabetLoc)

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.DescriptionLbl, .DescriptionLblFont, .DescriptionLblLoc, "توضیحات:") = False Then Exit Sub

                        End If

                        ' Signature captions appear on the last page, or on every page with
                        ' ShowSignAllPage. The QR code needs a configured template longer than one
                        ' character.
                        If SharedData.AppConfig.Factor.ShowSignAllPage OrElse pageCount = cbPageNumber.SelectedIndex - firstPage + 1 Then

                            StrFormat.Alignment = StringAlignment.Center
                            StrFormat.LineAlignment = StringAlignment.Near

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.SellerSign, .LableFont, .SellerSignLoc, SharedData.AppConfig.Factor.SellerSign) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.BuyerSign, .LableFont, .BuyerSignLoc, SharedData.AppConfig.Factor.BuyerSign) = False Then Exit Sub

                            If SharedData.AppConfig.Factor.QRCode.Trim.Length > 1 Then

                                ' The QR code is a square at the right end of the buyer signature
                                ' box, 2 units shorter than the box and 1 unit in from its edges.
                                ' A box at X 100, width 60 and height 30 gives a 28 square at X
                                ' 131.
                                Dim bs As Rectangle = .BuyerSignLoc
                                bs.Height = bs.Height - 2
                                bs.Width = bs.Height
                                bs.X = bs.X + (.BuyerSignLoc.Width - bs.Width - 1)
                                bs.Y += 1

                                ' The template is normalised by Language.StandardText, and
                                ' placeholders are replaced with invoice values. An empty postal
                                ' code or identifier becomes "1". Decimal values are turned into
                                ' text by implicit conversion.
                                Dim qrText As String = Language.ReversNumFromStandardText(Language.StandardText(SharedData.AppConfig.Factor.QRCode))

                                qrText = qrText.Replace(Language.StandardText("«جمعمبلغ»"), summary)
                                qrText = qrText.Replace(Language.StandardText("«کدپستی»"), IIf(FactorRow.PersonCodePosti.Trim.Length = 0, "1", FactorRow.PersonCodePosti.Trim))
                                qrText = qrText.Replace(Language.StandardText("«شناسهملی»"), IIf(FactorRow.PersonShenase.Trim.Length = 0, "1", FactorRow.PersonShenase.Trim))
                                qrText = qrText.Replace(Language.StandardText("«جمعمقدار»"), sumValue2Body)
                                qrText = qrText.Replace(Language.StandardText("«قابلپرداخت»"), Total)
                                qrText = qrText.Replace(Language.StandardText("«جمعمالیات»"), summaryMaliat2)
                                qrText = qrText.Replace(Language.StandardText("«شماره»"), FactorRow.Number)
                                qrText = qrText.Replace(Language.StandardText("«جمعتخفیف»"), summarydiscont2)
                                qrText = qrText.Replace(Language.StandardText("«تعداد»"), rws.Length)
                                qrText = qrText.Replace(Language.StandardText("«تعدادبند»"), rws.Length)
                                qrText = qrText.Replace(Language.StandardText("«تاريخ»"), d.Value(SharedData.AppConfig.Company.TarikhShamsi, False, Not SharedData.AppConfig.Company.TarikhBaGharn, "/"))
                                qrText = qrText.Replace(Language.StandardText("«خریدار»"), PersonName)

                                Dim item As String = ""

                                Dim fi As Decimal = 0

                                ' The item name and unit price come from the first row only.
                                ' Without rows they stay empty and 0.
                                If rws.Length > 0 Then

                                    With rws(0)

                                        fi = .NetPrice

                                        Dim ord = SharedData.FindAccListRow(.OrderTotalID, .OrderControlID, .OrderDetailID1, .OrderDetailID2, False, False)

                                        If ord IsNot Nothing Then item = ord.Title

                                    End With

                                End If

                                qrText = qrText.Replace(Language.StandardText("«کالا-»"), item)

                                qrText = qrText.Replace(Language.StandardText("«کالا»"), Common.GetShortAccountName(item))

                                ' The unit price uses the N format with Decimals places, so with
                                ' Decimals 2, the value 1500 prints "1,500.00".
                                qrText = qrText.Replace(Language.StandardText("«فی»"), fi.ToString("N" & SharedData.AppConfig.Factor.Decimals))

                                ' The text between the first "[" and the next "]" is passed to
                                ' CalcFloat, and its result replaces the brackets and their
                                ' contents. Only the first pair is evaluated.
                                If qrText.Contains("[") AndAlso qrText.Contains("]") Then

                                    Dim fst As Integer = qrText.IndexOf("[")

                                    Dim lst As Integer = qrText.IndexOf("]", fst)

                                    qrText = qrText.Substring(0, fst) & FenletorLib.Tools.CalcFloat(qrText.Substring(fst + 1, lst - fst - 1).Trim) & qrText.Substring(lst + 1)

                                End If

                                ' The generated QR bitmap is disposed as soon as it has been
                                ' drawn.
                                Using qr = Tools.[Shared].GenerateQRCode(qrText, Color.Black, Color.White)
                                    DrawImage(gr, False, bs, qr)
                                End Using

                            End If

                        End If

                        StrFormat.Alignment = StringAlignment.Near
                        StrFormat.LineAlignment = StringAlignment.Near

                        If SharedData.AppConfig.Factor.PrintRecForNumbers Then DrawRectangle(gr, False, .NumberLoc)

                        ' With PrintUserNumber, the printed number is UserNumber instead of
                        ' Number. Either one goes through AddZero with NumberLen.
                        If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Number, .ValueFont, .NumberLoc, AddZero(IIf(SharedData.AppConfig.Factor.PrintUserNumber, FactorRow.UserNumber, FactorRow.Number), SharedData.AppConfig.Factor.NumberLen)) = False Then Exit Sub

                        If SharedData.AppConfig.Factor.PrintTaxs Then

                            ' A tax id is printed only when its trimmed length is 22 or 23;
                            ' otherwise an empty string is drawn. The reference tax id follows the
                            ' same rule.
                            If Not FactorRow.IsTaxidNull AndAlso (FactorRow.Taxid.Trim.Length = 23 Or FactorRow.Taxid.Trim.Length = 22) Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Taxid, .ValueFont, .TaxidLoc, FactorRow.Taxid) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Taxid, .ValueFont, .TaxidLoc, String.Empty) = False Then Exit Sub
                            End If

                            If Not FactorRow.IsIrtaxidNull AndAlso (FactorRow.Irtaxid.Trim.Length = 23 Or FactorRow.Irtaxid.Trim.Length = 22) Then
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.IrTaxid, .ValueFont, .IrTaxidLoc, FactorRow.Irtaxid) = False Then Exit Sub
                            Else
                                If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.IrTaxid, .ValueFont, .IrTaxidLoc, String.Empty) = False Then Exit Sub
                            End If

                            ' A null TaxUID is written back into the row as an empty string before
                            ' it is drawn.
                            If FactorRow.IsTaxUIDNull Then FactorRow.TaxUID = String.Empty

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxRef, .ValueFont, .TaxRefLoc, FactorRow.TaxUID) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxStatus, .ValueFont, .TaxStatusLoc, TaxStatus) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.IrTaxNum, .ValueFont, .IrTaxNumLoc, IrNumber) = False Then Exit Sub

                            ' Right-to-left is set for the TaxIns label, which is Persian text.
                            StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TaxFormType, .ValueFont, .TaxFormTypeLoc, TaxIns) = False Then Exit Sub

                        End If

                        If SharedData.AppConfig.Factor.PrintFormNums Then

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.TolidAz, .ValueFont, .TolidAzLoc, CreatedFrom) = False Then Exit Sub

                            If DrawText(gr, IsScreen AndAlso ActiveItem = ActiveItems.Tolid, .ValueFont, .TolidLoc, CreatedTo) = False Then Exit Sub

                        End If

                        ' A 10 wide strip to the right of the table carries FactorRightText,
                        ' written vertically, centred along the table's height and set to the far
                        ' line side.
                        buy.Y = .DetailLoc.Top
                        buy.Height = .DetailLoc.Height
                        buy.X = .DetailLoc.Right
                        buy.Width = 10

                        StrFormat.FormatFlags = StrFormat.FormatFlags Or StringFormatFlags.DirectionVertical
                        StrFormat.LineAlignment = StringAlignment.Far
                        StrFormat.Alignment = StringAlignment.Center

                        If DrawText(gr, False, .LableFont, buy, SharedData.AppConfig.Factor.FactorRightText) = False Then Exit Sub

                        StrFormat.FormatFlags = StrFormat.FormatFlags Xor StringFormatFlags.DirectionVertical

                    End If

                    ' With PrintForDarman, a company address line is drawn below the seller
                    ' signature box. It is twice the box's width and 10 × ZoomRatio tall, and it
                    ' is drawn for every page.
                    If SharedData.AppConfig.Factor.PrintForDarman Then

                        r = .SellerSignLoc
                        r.Y = r.Bottom
                        r.Width += r.Width
                        r.Height = 10 * ZoomRatio

                        If DrawText(gr, False, .ValueFont, r, "آدرس:" & SharedData.AppConfig.Company.Address & "    تلفن:" & SharedData.AppConfig.Company.Tel & "     فكس:" & SharedData.AppConfig.Company.Fax) = False Then Exit Sub

                    End If

                    ' The watermark image and text depend on DefineType and are drawn last, over
                    ' the rest of the page. The text is drawn by DrawText45 across the margin
                    ' rectangle.
                    If SharedData.AppConfig.Factor.ShowWatermakImage(DefineType) Then DrawWatermarkImage(gr, .Margin, .WatermarkImg)

                    If SharedData.AppConfig.Factor.ShowWatermakText(DefineType) Then
                        If DrawText45(gr, False, .TitleFont, .Margin, Common.FactorFormName(DefineType, 1)) = False Then Exit Sub
                    End If

                Next
            End With
        End Using

    End Sub

End Class
