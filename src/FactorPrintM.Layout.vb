Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports AccWin.AccTools

Partial Public Class FactorPrintM
    Inherits AccWin.AccTools.BaseFormRad

    ''' <summary>
    ''' The fields of the layout text in their order. PaperWidth and PaperHeight are the form's
    ''' Paper; every other name is a member of ActiveFactor. New fields are only ever appended.
    ''' </summary>
    Private Shared ReadOnly DefinitionFields() As String = (
        "Reserved1 Margin LogoLoc TitleLoc NumberLblLoc NumberLoc DateLblLoc DateLoc SellerLoc " &
        "SellerTitleLoc SellerFinancialCodeLblLoc SellerFinancialCodeLoc SellerAddressLblLoc " &
        "SellerAddressLoc SellerTelLblLoc SellerTelLoc SellerFaxLblLoc SellerFaxLoc " &
        "SellerEmailLblLoc SellerEmailLoc SellerWebLblLoc SellerWebLoc BuyerLoc BuyerTitleLblLoc " &
        "BuyerTitleLoc BuyerFinancialCodeLblLoc BuyerFinancialCodeLoc BuyerAddressLblLoc " &
        "BuyerAddressLoc BuyerTelLblLoc BuyerTelLoc BuyerFaxLblLoc BuyerFaxLoc BuyerEmailLblLoc " &
        "BuyerEmailLoc BuyerWebLblLoc BuyerWebLoc DetailLoc DetailTitleHeight ItemHeight " &
        "TotalPriceWidth NetPriceWidth UnitWidth ValueWidth DescriptionWidth CodeWidth SummaryLoc " &
        "SumWidth AvarezLblLoc AvarezLoc DiscontLblLoc DiscontLoc PayableLblLoc PayableLoc " &
        "SellTypeLblLoc SellTypeLoc PayableAlphabetLoc DescriptionLblLoc DescriptionLoc " &
        "SellerSignLoc BuyerSignLoc TitleFont LableFont ValueFont VerticalTitleFont " &
        "SellerNameFont BuyerNameFont SummaryTextFont SummaryDigitFont PayableTextFont " &
        "PayableDigitFont PayableAlphabetFont DescriptionLblFont DescriptionFont DetailTitleFont " &
        "DetailTextFont DetailDigitFont FactorImage Reserved2 HamlLblLoc HamlLoc SumLblLoc SumLoc " &
        "GrandTotalWidth MaliatAvarezWidth DiscontTotalWidth DiscontWidth DiscontTotalLblLoc " &
        "DiscontTotalLoc PaperWidth PaperHeight ZowjKolWidth ZowjInUnitLineWidth WidthWidth " &
        "LenghtWidth HeighWidth SellerShenasLblLoc SellerShenasLoc SellerPostiLblLoc " &
        "SellerPostiLoc BuyerShenasLblLoc BuyerShenasLoc BuyerPostiLblLoc BuyerPostiLoc " &
        "SellerTitleLblLoc ValueSumLoc SellerBackground DateSeparator PrintCentury PrePayLblLoc " &
        "PrePayLoc EvenBackground PrintFormat TaxStatusLblLoc TaxStatusLoc TaxidLblLoc TaxidLoc " &
        "IrTaxidLblLoc IrTaxidLoc IrTaxNumLblLoc IrTaxNumLoc TaxRefLblLoc TaxRefLoc " &
        "TaxFormTypeLblLoc TaxFormTypeLoc TolidAzLblLoc TolidAzLoc TolidLblLoc TolidLoc " &
        "DetailHamlWidth HeaderImg SellerSignImg LogoImg WatermarkImg").Split(" "c)

    ''' <summary>
    ''' The whole layout (ActiveFactor and Paper) as one text: fields separated by ",", each
    ''' followed by one; rectangles X;Y;Width;Height, fonts Name;Size;Style;Unit;GdiCharSet,
    ''' colours ARGB, images Base64. A shorter, older text sets the fields it has and leaves the
    ''' rest as they are.
    ''' </summary>
    Private Property FormDefinition As String
        Get
            Dim sb As New StringBuilder
            For Each field In DefinitionFields
                Select Case field
                    Case "PaperWidth" : sb.Append(Paper.Width)
                    Case "PaperHeight" : sb.Append(Paper.Height)
                    Case Else : sb.Append(DefinitionText(GetType(FactorDefinitionType).GetField(field).GetValue(ActiveFactor)))
                End Select
                sb.Append(","c)
            Next
            Return sb.ToString
        End Get
        Set(value As String)
            Dim parts = value.Split(","c)
            ' The part after the last comma is not a field.
            For i = 0 To Math.Min(parts.Length - 1, DefinitionFields.Length) - 1
                Select Case DefinitionFields(i)
                    Case "PaperWidth" : Paper.Width = CInt(parts(i))
                    Case "PaperHeight" : Paper.Height = CInt(parts(i))
                    Case Else
                        Dim fi = GetType(FactorDefinitionType).GetField(DefinitionFields(i))
                        fi.SetValue(ActiveFactor, DefinitionValue(parts(i), fi.FieldType))
                End Select
            Next
        End Set
    End Property

    Private Shared Function DefinitionText(Value As Object) As String
        If Value Is Nothing Then Return String.Empty
        If TypeOf Value Is Rectangle Then
            Dim r = CType(Value, Rectangle)
            Return String.Join(";", r.X, r.Y, r.Width, r.Height)
        ElseIf TypeOf Value Is Font Then
            Dim f = CType(Value, Font)
            ' "Bold, Italic" would break the text at its comma, so combined styles go as a number.
            Dim style = f.Style.ToString
            If style.Contains(",") Then style = CInt(f.Style).ToString
            Return String.Join(";", If(f.OriginalFontName, f.Name), f.Size.ToString(CultureInfo.InvariantCulture), style, f.Unit, f.GdiCharSet)
        ElseIf TypeOf Value Is SolidBrush Then
            Return CType(Value, SolidBrush).Color.ToArgb.ToString
        ElseIf TypeOf Value Is Byte() Then
            Return Convert.ToBase64String(CType(Value, Byte()))
        ElseIf TypeOf Value Is [Enum] Then
            Return CInt(Value).ToString
        End If
        Return Convert.ToString(Value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function DefinitionValue(Text As String, Type As Type) As Object
        Dim p = Text.Split(";"c)
        If Type Is GetType(Rectangle) Then
            Return New Rectangle(CInt(p(0)), CInt(p(1)), CInt(p(2)), CInt(p(3)))
        ElseIf Type Is GetType(Font) Then
            Return New Font(p(0), Single.Parse(p(1), CultureInfo.InvariantCulture), CType([Enum].Parse(GetType(FontStyle), p(2)), FontStyle),
                            CType([Enum].Parse(GetType(GraphicsUnit), p(3)), GraphicsUnit), CByte(p(4)))
        ElseIf Type Is GetType(Brush) Then
            Return New SolidBrush(Color.FromArgb(CInt(Text)))
        ElseIf Type Is GetType(Byte()) Then
            Return If(Text.Length = 0, Nothing, Convert.FromBase64String(Text))
        ElseIf Type.IsEnum Then
            Return [Enum].ToObject(Type, CInt(Text))
        End If
        Return Convert.ChangeType(Text, Type, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Loads the built-in layout Number (1 or 2).
    ''' </summary>
    Private Sub LoadDefalts(Number As Integer)
        FormDefinition = DefaultDef(Number - 1)
    End Sub

    Private Function RectToStr(Loc As Rectangle) As String
        Return String.Format("X:{0}   Y:{1}   W:{2}   H:{3}", Loc.X, Loc.Y, Loc.Width, Loc.Height)
    End Function

    ''' <summary>
    ''' Zooms so that the whole page fits in pnlMain.
    ''' </summary>
    Private Sub SetAutoZoomRatio()
        SetZoom(Math.Min((pnlMain.ClientSize.Width - 10) / (Paper.Width * DPM), (pnlMain.ClientSize.Height - 10) / (Paper.Height * DPM)))
    End Sub

    Private Sub SetZoom(Ratio As Single)
        ' The panel can be smaller than the page margin before the form is laid out.
        ZoomRatio = Math.Max(Ratio, 0.1F)
        txtZoom.Text = CInt(ZoomRatio * 100).ToString
        SetPictureSize()
        SetLocations()
    End Sub

    Private Sub miZoom_Click(sender As Object, e As EventArgs) Handles miZoom30.Click, miZoom50.Click, miZoom75.Click, miZoom100.Click, miZoom150.Click, miZoom200.Click
        SetZoom(CInt(CType(sender, ToolStripMenuItem).Text.TrimEnd("%"c)) / 100)
    End Sub

    Private Sub txtZoom_KeyDown(sender As Object, e As KeyEventArgs) Handles txtZoom.KeyDown
        Dim percent As Integer
        If e.KeyCode = Keys.Enter AndAlso Integer.TryParse(txtZoom.Text.Trim.TrimEnd("%"c), percent) AndAlso percent > 0 Then SetZoom(percent / 100)
    End Sub

    ''' <summary>
    ''' Selects the item under the pointer in design mode: the column and row lines of the
    ''' table first, then the smallest item that holds the point. Runs at the mouse press; the
    ''' Click that follows the same press is skipped through AbortClick.
    ''' </summary>
    Private Sub pnlPaper_Click(sender As Object, e As EventArgs) Handles pnlPaper.Click
        If Not DefineFactor OrElse AbortClick Then Exit Sub
        AbortClick = True
        pnlPaper.Focus()
        Dim px = If(TypeOf e Is MouseEventArgs, CType(e, MouseEventArgs).Location, pnlPaper.PointToClient(MousePosition))
        ' Millimetres inside the margin, the unit of every position of the layout.
        Dim P As New Point(CInt(px.X / DPM / ZoomRatio) - ActiveFactor.Margin.Left, CInt(px.Y / DPM / ZoomRatio) - ActiveFactor.Margin.Top)
        Dim found = ActiveItems.None
        With ActiveFactor
            Dim x As Integer = 0
            Dim columns = New Object() {ActiveItems.GrandTotalLine, .GrandTotalWidth, ActiveItems.MaliatAvarezLine, .MaliatAvarezWidth,
                ActiveItems.DiscontTotalLine, .DiscontTotalWidth, ActiveItems.DiscontLine, .DiscontWidth,
                ActiveItems.DetailHamlLine, If(SharedData.AppConfig.Factor.UseHaml, .DetailHamlWidth, 0), ActiveItems.TotalPriceLine, .TotalPriceWidth,
                ActiveItems.NetPriceLine, .NetPriceWidth, ActiveItems.UnitLine, If(SharedData.AppConfig.Factor.SellingType <> 1, .UnitWidth, 0),
                ActiveItems.ZowjKolLine, .ZowjKolWidth, ActiveItems.ZowjInUnitLine, .ZowjInUnitLineWidth, ActiveItems.WidthLine, .WidthWidth,
                ActiveItems.LenghtLine, .LenghtWidth, ActiveItems.HeighLine, .HeighWidth, ActiveItems.ValueLine, .ValueWidth,
                ActiveItems.DescriptionLine, .DescriptionWidth}
            For i = 0 To columns.Length - 1 Step 2
                If columns(i + 1) <= 0 Then Continue For
                x += columns(i + 1)
                If found = ActiveItems.None AndAlso VertLineContains(.DetailLoc.Top, .DetailLoc.Bottom, x, P) Then found = columns(i)
            Next
            Dim y = .DetailLoc.Top + .DetailTitleHeight
            If HorizLineContains(.DetailLoc.Left, .DetailLoc.Right, y, P) Then found = ActiveItems.DetailTitleHeight
            While found = ActiveItems.None AndAlso .ItemHeight > 0 AndAlso y < .DetailLoc.Bottom - 1
                y += .ItemHeight
                If HorizLineContains(.DetailLoc.Left, .DetailLoc.Right, y, P) Then found = ActiveItems.ItemHeight
            End While
            If found = ActiveItems.None AndAlso VertLineContains(.SummaryLoc.Top, .SummaryLoc.Bottom, .SumWidth, P) Then found = ActiveItems.SumLine
            If found = ActiveItems.None Then
                Dim items = New Object() {ActiveItems.Logo, .LogoLoc, ActiveItems.Title, .TitleLoc, ActiveItems.NumberLbl, .NumberLblLoc,
                    ActiveItems.Number, .NumberLoc, ActiveItems.DateOfLbl, .DateLblLoc, ActiveItems.DateOf, .DateLoc,
                    ActiveItems.Seller, .SellerLoc, ActiveItems.SellerTitlelbl, .SellerTitleLblLoc, ActiveItems.SellerTitle, .SellerTitleLoc,
                    ActiveItems.SellerFinancialCodeLbl, .SellerFinancialCodeLblLoc, ActiveItems.SellerFinancialCode, .SellerFinancialCodeLoc,
                    ActiveItems.SellerAddressLbl, .SellerAddressLblLoc, ActiveItems.SellerAddress, .SellerAddressLoc,
                    ActiveItems.SellerTelLbl, .SellerTelLblLoc, ActiveItems.SellerTel, .SellerTelLoc, ActiveItems.SellerFaxLbl, .SellerFaxLblLoc,
                    ActiveItems.SellerFax, .SellerFaxLoc, ActiveItems.SellerEmailLbl, .SellerEmailLblLoc, ActiveItems.SellerEmail, .SellerEmailLoc,
                    ActiveItems.SellerWebLbl, .SellerWebLblLoc, ActiveItems.SellerWeb, .SellerWebLoc, ActiveItems.SellerShenasLbl, .SellerShenasLblLoc,
                    ActiveItems.SellerShenas, .SellerShenasLoc, ActiveItems.SellerPostiLbl, .SellerPostiLblLoc, ActiveItems.SellerPosti, .SellerPostiLoc,
                    ActiveItems.Buyer, .BuyerLoc, ActiveItems.BuyerTitleLbl, .BuyerTitleLblLoc, ActiveItems.BuyerTitle, .BuyerTitleLoc,
                    ActiveItems.BuyerFinancialCodeLbl, .BuyerFinancialCodeLblLoc, ActiveItems.BuyerFinancialCode, .BuyerFinancialCodeLoc,
                    ActiveItems.BuyerAddressLbl, .BuyerAddressLblLoc, ActiveItems.BuyerAddress, .BuyerAddressLoc,
                    ActiveItems.BuyerTelLbl, .BuyerTelLblLoc, ActiveItems.BuyerTel, .BuyerTelLoc, ActiveItems.BuyerFaxLbl, .BuyerFaxLblLoc,
                    ActiveItems.BuyerFax, .BuyerFaxLoc, ActiveItems.BuyerEmailLbl, .BuyerEmailLblLoc, ActiveItems.BuyerEmail, .BuyerEmailLoc,
                    ActiveItems.BuyerWebLbl, .BuyerWebLblLoc, ActiveItems.BuyerWeb, .BuyerWebLoc, ActiveItems.BuyerShenasLbl, .BuyerShenasLblLoc,
                    ActiveItems.BuyerShenas, .BuyerShenasLoc, ActiveItems.BuyerPostiLbl, .BuyerPostiLblLoc, ActiveItems.BuyerPosti, .BuyerPostiLoc,
                    ActiveItems.Summary, .SummaryLoc, ActiveItems.SumLbl, .SumLblLoc, ActiveItems.Sum, .SumLoc,
                    ActiveItems.DiscontTotalLbl, .DiscontTotalLblLoc, ActiveItems.DiscontTotal, .DiscontTotalLoc,
                    ActiveItems.AvarezLbl, .AvarezLblLoc, ActiveItems.Avarez, .AvarezLoc, ActiveItems.HamlLbl, .HamlLblLoc, ActiveItems.Haml, .HamlLoc,
                    ActiveItems.PrePayLbl, .PrePayLblLoc, ActiveItems.PrePay, .PrePayLoc, ActiveItems.DiscontLbl, .DiscontLblLoc,
                    ActiveItems.Discont, .DiscontLoc, ActiveItems.PayableLbl, .PayableLblLoc, ActiveItems.Payable, .PayableLoc,
                    ActiveItems.ValueSum, .ValueSumLoc, ActiveItems.SellTypeLbl, .SellTypeLblLoc, ActiveItems.SellType, .SellTypeLoc,
                    ActiveItems.PayableAlphabet, .PayableAlphabetLoc, ActiveItems.DescriptionLbl, .DescriptionLblLoc,
                    ActiveItems.Description, .DescriptionLoc, ActiveItems.SellerSign, .SellerSignLoc, ActiveItems.BuyerSign, .BuyerSignLoc,
                    ActiveItems.TaxStatusLbl, .TaxStatusLblLoc, ActiveItems.TaxStatus, .TaxStatusLoc, ActiveItems.TaxidLbl, .TaxidLblLoc,
                    ActiveItems.Taxid, .TaxidLoc, ActiveItems.IrTaxidLbl, .IrTaxidLblLoc, ActiveItems.IrTaxid, .IrTaxidLoc,
                    ActiveItems.IrTaxNumLbl, .IrTaxNumLblLoc, ActiveItems.IrTaxNum, .IrTaxNumLoc, ActiveItems.TaxRefLbl, .TaxRefLblLoc,
                    ActiveItems.TaxRef, .TaxRefLoc, ActiveItems.TaxFormTypeLbl, .TaxFormTypeLblLoc, ActiveItems.TaxFormType, .TaxFormTypeLoc,
                    ActiveItems.TolidAzLbl, .TolidAzLblLoc, ActiveItems.TolidAz, .TolidAzLoc, ActiveItems.TolidLbl, .TolidLblLoc, ActiveItems.Tolid, .TolidLoc}
                Dim area = Integer.MaxValue
                For i = 0 To items.Length - 1 Step 2
                    Dim r = CType(items(i + 1), Rectangle)
                    If r.Contains(P) AndAlso r.Width * r.Height < area Then
                        found = items(i)
                        area = r.Width * r.Height
                        tspInfo.Text = RectToStr(r)
                    End If
                Next
            End If
        End With
        ActiveItem = found
        tspHelp.Text = "كشیدن با موس = حركت | چرخ موس و فلش‌ها = حركت و تغییر اندازه"
        SetLocations()
    End Sub

    ''' <summary>
    ''' Mouse drag: moves by Offset millimetres (start minus end), kept inside the margin like
    ''' the wheel and key moves.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Rectangle, ByVal Offset As Point)
        If DefineFactor = False Then Exit Sub
        Loc.X = Math.Max(0, Math.Min(ActiveFactor.Margin.Width, Loc.X - Offset.X))
        Loc.Y = Math.Max(0, Math.Min(ActiveFactor.Margin.Height, Loc.Y - Offset.Y))
        tspInfo.Text = RectToStr(Loc)
    End Sub

    Private Sub MoveLocation(ByRef Loc As Integer, ByVal Offset As Integer)
        If DefineFactor = False Then Exit Sub
        Loc = Math.Max(0, Math.Min(ActiveFactor.Margin.Width, Loc - Offset))
        tspInfo.Text = Loc.ToString
    End Sub

    ''' <summary>
    ''' Hands a wheel or key event of MoveActiveItem to its own overload.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Rectangle, ByVal e As EventArgs, Optional Resize As Boolean = True)
        If TypeOf e Is KeyEventArgs Then MoveLocation(Loc, DirectCast(e, KeyEventArgs), Resize) Else MoveLocation(Loc, DirectCast(e, MouseEventArgs), Resize)
    End Sub

    Private Sub MoveLocation(ByRef Loc As Integer, ByVal e As EventArgs)
        If TypeOf e Is KeyEventArgs Then MoveLocation(Loc, DirectCast(e, KeyEventArgs)) Else MoveLocation(Loc, DirectCast(e, MouseEventArgs))
    End Sub

    Private Sub pnlPaper_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles pnlPaper.PreviewKeyDown
        ' Arrow keys on the page edit the layout instead of moving the focus.
        If e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down Then e.IsInputKey = True
    End Sub

    ''' <summary>
    ''' Arrow keys move or resize the selected item; with Ctrl they select the next (Down, Left)
    ''' or previous (Up, Right) item.
    ''' </summary>
    Private Sub FactorPrintM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If Not DefineFactor OrElse ActiveItem = ActiveItems.None OrElse ToolStrip1.ContainsFocus Then Exit Sub
        If e.KeyCode < Keys.Left OrElse e.KeyCode > Keys.Down Then Exit Sub
        If e.Control Then
            Dim last = [Enum].GetValues(GetType(ActiveItems)).Cast(Of ActiveItems).Max()
            ActiveItem += If(e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left, 1, -1)
            If ActiveItem > last Then ActiveItem = ActiveItems.Margin
            If ActiveItem = ActiveItems.None Then ActiveItem = last
            tspInfo.Text = ActiveItem.ToString
            e.Handled = True
            SetLocations()
        Else
            MoveActiveItem(e)
        End If
        BypassKey = e.Handled
    End Sub

    Private Sub miFont_Click(sender As Object, e As EventArgs) Handles miFontTitle.Click, miFontLable.Click, miFontValue.Click, miFontVerticalTitle.Click,
            miFontSellerName.Click, miFontBuyerName.Click, miFontSummaryText.Click, miFontSummaryDigit.Click, miFontPayableText.Click, miFontPayableDigit.Click,
            miFontPayableAlphabet.Click, miFontDescriptionlbl.Click, miFontDescription.Click, miFontDetailTitle.Click, miFontDetailText.Click, miFontDetailDigit.Click
        ' The item's name after "miFont" names the font of the layout: miFontTitle edits TitleFont.
        Dim fi = GetType(FactorDefinitionType).GetField(CType(sender, ToolStripItem).Name.Substring(6) & "Font", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        FontSelect.Font = CType(fi.GetValue(ActiveFactor), Font)
        If FontSelect.ShowDialog() = DialogResult.OK Then
            fi.SetValue(ActiveFactor, FontSelect.Font)
            SetLocations()
        End If
    End Sub

    Private Sub miMargins_Click(sender As Object, e As EventArgs) Handles miMargins.Click
        ActiveItem = ActiveItems.Margin
        tspInfo.Text = RectToStr(ActiveFactor.Margin)
        SetLocations()
    End Sub

    Private Sub miInitialState_Click(sender As Object, e As EventArgs) Handles miInitialState.Click, miInitialState2.Click
        LoadDefalts(If(sender Is miInitialState2, 2, 1))
        SetPictureSize()
        SetLocations()
    End Sub

    Private Sub FactorPrintM_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' A press that started on the page ends without a drag; the selection stays, as on
        ' pnlPaper_LostFocus when the focus leaves the form.
        MouseDownStart.X = 0
    End Sub

    ''' <summary>
    ''' Saves the layout into its SmallLists row, or a new row of this type and print series.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim title = "الگوی چاپ " & FactorFormName(DefineType, 1) & If(DefineTypeAdd = 26, " (سری 2)", "")
        Try
            Using sl As New SmallList
                ActiveID = sl.Save(ActiveID, DefineType + DefineTypeAdd, title, FormDefinition)
            End Using
        Catch ex As Exception
            AzExceptionShow.Show(ex, "خطا", "امكان ذخیره الگوی چاپ وجود ندارد.")
            ReportErrors(ex, "", True)
            Exit Sub
        End Try
        Dim row = dsDefinition.FindByID(ActiveID)
        If row Is Nothing Then
            dsDefinition.Rows.Add(ActiveID, DefineType + DefineTypeAdd, title, FormDefinition)
        Else
            row.Description = FormDefinition
        End If
        tspHelp.Text = "الگوی چاپ ذخیره شد."
    End Sub

    Private Sub btnPagePrev_Click(sender As Object, e As EventArgs) Handles btnPagePrev.Click
        If cbPageNumber.SelectedIndex > 0 Then cbPageNumber.SelectedIndex -= 1
    End Sub

    Private Sub btnPageNext_Click(sender As Object, e As EventArgs) Handles btnPageNext.Click
        If cbPageNumber.SelectedIndex < cbPageNumber.Items.Count - 1 Then cbPageNumber.SelectedIndex += 1
    End Sub

    Private Sub cbPageNumber_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPageNumber.SelectedIndexChanged
        pnlPaper.Invalidate()
    End Sub

    ''' <summary>
    ''' Scale from millimetres to device pixels while a page is drawn under Mono, else 0.
    ''' </summary>
    Private MonoScale As Single = 0

    ''' <summary>
    ''' Draws the page. Mono's GDI+ (libgdiplus) ignores PageScale and misplaces text in
    ''' millimetre page units, so under Mono the page is drawn in pixels under a world transform
    ''' of the same scale (UseMonoScale), with the layout's fonts shrunk by that scale while it
    ''' draws; text and lines then come out as GDI+ draws them on Windows. Its printing surface
    ''' also drops text drawn in a rectangle, so a printed page is drawn on a 200 dpi image first.
    ''' </summary>
    Private Sub DrawPage(gr As Graphics, IsScreen As Boolean)
        ' DrawItems prints at zoom 1; the preview keeps its own.
        Dim zoom = ZoomRatio
        Try
            DrawOn(gr, IsScreen)
        Finally
            ZoomRatio = zoom
        End Try
    End Sub

    Private Sub DrawOn(gr As Graphics, IsScreen As Boolean)
        If Type.GetType("Mono.Runtime") Is Nothing Then
            DrawItems(gr, IsScreen)
        ElseIf IsScreen Then
            DrawScaled(gr, True)
        Else
            Using bmp As New Bitmap(CInt(Paper.Width * 200 / 25.4), CInt(Paper.Height * 200 / 25.4))
                bmp.SetResolution(200, 200)
                Using bg = Graphics.FromImage(bmp)
                    bg.Clear(Color.White)
                    DrawScaled(bg, False)
                End Using
                gr.PageUnit = GraphicsUnit.Display
                gr.DrawImage(bmp, 0, 0, CSng(Paper.Width / 0.254), CSng(Paper.Height / 0.254))
            End Using
            ' Mono hands CUPS a landscape page already turned, and with it the landscape option,
            ' which turns the pages after the first once more; so CUPS is told of a wide page.
            With PrintDocument1.DefaultPageSettings
                If .Landscape Then
                    .PaperSize = New Printing.PaperSize(.PaperSize.PaperName, .PaperSize.Height, .PaperSize.Width)
                    .Landscape = False
                End If
            End With
        End If
    End Sub

    Private Sub DrawScaled(gr As Graphics, IsScreen As Boolean)
        MonoScale = CSng(gr.DpiX / 25.4 * If(IsScreen, ZoomRatio, 1))
        Dim fonts = GetType(FactorDefinitionType).GetFields().Where(Function(f) f.FieldType Is GetType(Font)).ToArray()
        Dim saved = fonts.Select(Function(f) CType(f.GetValue(ActiveFactor), Font)).ToArray()
        ' libgdiplus sizes text at 96 dpi whatever the resolution of the surface.
        Dim shrink = MonoScale * 96 / gr.DpiX
        For i = 0 To fonts.Length - 1
            fonts(i).SetValue(ActiveFactor, New Font(saved(i).FontFamily, saved(i).Size / shrink, saved(i).Style, saved(i).Unit, saved(i).GdiCharSet))
        Next
        Try
            DrawItems(gr, IsScreen)
        Finally
            For i = 0 To fonts.Length - 1
                CType(fonts(i).GetValue(ActiveFactor), Font).Dispose()
                fonts(i).SetValue(ActiveFactor, saved(i))
            Next
            MonoScale = 0
        End Try
    End Sub

    Private Sub UseMonoScale(gr As Graphics)
        gr.PageUnit = GraphicsUnit.Pixel
        gr.PageScale = 1
        gr.ResetTransform()
        gr.ScaleTransform(MonoScale, MonoScale)
    End Sub

End Class
