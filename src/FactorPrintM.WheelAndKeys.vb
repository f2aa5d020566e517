' Lets the user place and size the layout fields of ActiveFactor on the pnlPaper preview with the
' mouse wheel and the arrow keys, and paints that preview. A wheel event on the panel goes to
' MoveActiveItem, which picks the field or field block named by ActiveItem, passes each one to a
' MoveLocation overload (Rectangle for placed fields, Integer for single widths and heights), and
' then calls SetLocations. The overloads share state: DefineFactor must be on or they change
' nothing, the modifier keys or the arrow key pick the edit, ActiveFactor.Margin and Bound clamp
' the result, and tspInfo and tspHelp show the new value and the controls. A flag makes Paint
' return at once while a paint pass is already running.
Imports AccWin.AccTools

Partial Public Class FactorPrintM
    Inherits AccWin.AccTools.BaseFormRad

    ''' <summary>
    ''' The largest size the wheel or the arrow keys give the selected item: the paper for the
    ''' margin, the margin for every other item.
    ''' </summary>
    Private ReadOnly Property Bound As Size
        Get
            Return If(ActiveItem = ActiveItems.Margin, Paper, ActiveFactor.Margin.Size)
        End Get
    End Property

    ''' <summary>
    ''' Picks one of four edits from the modifier keys, checked in the order Shift, Ctrl, Alt, none,
    ''' so Shift held with Ctrl resizes rather than moves. Resize False turns the Shift and Alt
    ''' branches into no-ops but still moves with Ctrl or with no modifier. That is how block
    ''' members follow their head field without changing size. Loc is ByRef, so the caller's value
    ''' receives the result.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Rectangle, ByVal e As MouseEventArgs, Optional Resize As Boolean = True)
        ' While DefineFactor is off, neither the rectangle nor the status text changes.
        If DefineFactor = False Then Exit Sub
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            If Resize = True Then
                ' One wheel notch reports a Delta of 120, so each notch changes the value by 1,
                ' and wheeling up (positive Delta) makes it smaller. Example: Width 40 with Delta
                ' 120 gives 39, and with Delta -240 gives 42. The division is floating point and
                ' CInt rounds half to even, so Delta 60 on Width 40 gives CInt(39.5) = 40 and
                ' nothing changes. A result outside 5 to Bound.Width - 1 stops at 5 when Delta is
                ' positive and at Bound.Width otherwise.
                Dim Num As Integer = CInt(Loc.Width - e.Delta / 120)
                'For Resize Of controls (Shift-Wheel)
                If Num >= 5 AndAlso Num < Bound.Width Then
                    Loc.Width = Num
                ElseIf e.Delta > 0 Then
                    ' Example: Width 5 with Delta 120 gives Num 4, which is below the range, so
                    ' the width stays 5.
                    Loc.Width = 5
                Else
                    ' Example: Width Bound.Width - 1 with Delta -120 gives Bound.Width, which the
                    ' range excludes, so this branch sets exactly Bound.Width. Each further notch
                    ' down keeps it there.
                    Loc.Width = Bound.Width
                End If
            End If
        ElseIf My.Computer.Keyboard.CtrlKeyDown = True Then
            ' X and Y use the same step of 1 per notch, with 0 as the minimum and Margin.Width or
            ' Margin.Height as the maximum. A result outside that range becomes the maximum when
            ' Delta is positive and 0 otherwise, so a field at one edge jumps to the other.
            Dim Num As Integer = CInt(Loc.X - e.Delta / 120)
            'Move X
            If Num >= 0 AndAlso Num < ActiveFactor.Margin.Width Then
                Loc.X = Num
            ElseIf e.Delta > 0 Then
                ' Example: X at Margin.Width with Delta -120 gives Margin.Width + 1, which is out
                ' of range with a negative Delta, so X jumps to 0.
                Loc.X = ActiveFactor.Margin.Width
            Else
                Loc.X = 0
            End If
        ElseIf My.Computer.Keyboard.AltKeyDown = True Then
            If Resize = True Then
                ' Height uses 0 to Bound.Height - 1 as its range and, unlike width, can go down to
                ' 0. Out of range it becomes 0 on wheel up and Bound.Height on wheel down.
                ' Example: Height 3 with Delta 360 gives 0.
                Dim Num As Integer = CInt(Loc.Height - e.Delta / 120)
                'For Change Height Of Line
                If Num >= 0 AndAlso Num < Bound.Height Then
                    Loc.Height = Num
                ElseIf e.Delta > 0 Then
                    Loc.Height = 0
                Else
                    Loc.Height = Bound.Height
                End If
            End If
        Else
            ' A plain wheel moves Y. Example: Y 0 with Delta 120 gives -1, so Y wraps to
            ' Margin.Height.
            Dim Num As Integer = CInt(Loc.Y - e.Delta / 120)
            'Move Y
            If Num >= 0 AndAlso Num < ActiveFactor.Margin.Height Then
                Loc.Y = Num
            ElseIf e.Delta > 0 Then
                Loc.Y = ActiveFactor.Margin.Height
            Else
                Loc.Y = 0
            End If
        End If
        ' Runs after every branch, including when Resize False left the rectangle untouched, so
        ' the status always shows Loc's current value as RectToStr formats it.
        tspInfo.Text = RectToStr(Loc)
    End Sub

    ''' <summary>
    ''' Edits a single number, such as a column width or a row height, by 1 per notch, with wheel up
    ''' making it smaller. Shift bounds it by Margin.Width; any other state, Ctrl and Alt included,
    ''' bounds it by Margin.Height. Out of range it wraps the same way X and Y do in the Rectangle
    ''' overload. Example: 10 with Delta -240 gives 12, and 0 with Delta 120 gives -1, which becomes
    ''' the bound.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Integer, ByVal e As MouseEventArgs)
        If DefineFactor = False Then Exit Sub
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            Dim Num As Integer = CInt(Loc - e.Delta / 120)
            'DescriptionWidth
            If Num >= 0 AndAlso Num < ActiveFactor.Margin.Width Then
                Loc = Num
            ElseIf e.Delta > 0 Then
                Loc = ActiveFactor.Margin.Width
            Else
                Loc = 0
            End If
        Else
            Dim Num As Integer = CInt(Loc - e.Delta / 120)
            'Height line and other width
            If Num >= 0 AndAlso Num < ActiveFactor.Margin.Height Then
                Loc = Num
            ElseIf e.Delta > 0 Then
                Loc = ActiveFactor.Margin.Height
            Else
                Loc = 0
            End If
        End If
        tspInfo.Text = Loc.ToString
    End Sub

    Private Sub pnlPaper_MouseWheel(sender As Object, e As MouseEventArgs) Handles pnlPaper.MouseWheel
        If DefineFactor = False Then Exit Sub
        ' The help text is set before the checks below, so it appears on any wheel over the paper
        ' while DefineFactor is on, even with nothing selected.
        tspHelp.Text = "حركت چرخ موس = حركت عمودی | حركت چرخ موس همراه با Ctrl = حركت افقی | حركت چرخ موس همراه با Shift = تغییر عرض | حركت چرخ موس همراه با Alt = تغییر ارتفاع "
        ' A zero Delta would give no step, and returning skips the dispatch and its SetLocations
        ' call. In design mode the handler also returns here.
        If Me.DesignMode = True OrElse ActiveItem = ActiveItems.None OrElse e.Delta = 0 Then Return
        MoveActiveItem(e)
    End Sub

    ''' <summary>
    ''' Moves or resizes the selected item, or its whole block, by a wheel or arrow-key event.
    ''' </summary>
    Private Sub MoveActiveItem(e As EventArgs)
        ' Block heads (Buyer, Seller, Summary) pass Resize only with their first field and False
        ' with the rest. Shift or Alt therefore resizes just the head, while the move edits shift
        ' every member. Each field is clamped on its own, so a member at an edge can wrap to the
        ' far side while the others move by one step. tspInfo ends up showing the last field
        ' touched, not the head.
        Select Case ActiveItem
            Case ActiveItems.Buyer
                MoveLocation(ActiveFactor.BuyerLoc, e)
                MoveLocation(ActiveFactor.BuyerAddressLoc, e, False)
                MoveLocation(ActiveFactor.BuyerAddressLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerEmailLoc, e, False)
                MoveLocation(ActiveFactor.BuyerEmailLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerFaxLoc, e, False)
                MoveLocation(ActiveFactor.BuyerFaxLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerFinancialCodeLoc, e, False)
                MoveLocation(ActiveFactor.BuyerFinancialCodeLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerSignLoc, e, False)
                MoveLocation(ActiveFactor.BuyerTelLoc, e, False)
                MoveLocation(ActiveFactor.BuyerTelLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerTitleLoc, e, False)
                MoveLocation(ActiveFactor.BuyerTitleLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerWebLoc, e, False)
                MoveLocation(ActiveFactor.BuyerWebLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerShenasLoc, e, False)
                MoveLocation(ActiveFactor.BuyerShenasLblLoc, e, False)
                MoveLocation(ActiveFactor.BuyerPostiLoc, e, False)
                MoveLocation(ActiveFactor.BuyerPostiLblLoc, e, False)


            Case ActiveItems.BuyerAddress
                MoveLocation(ActiveFactor.BuyerAddressLoc, e)
            Case ActiveItems.BuyerAddressLbl
                MoveLocation(ActiveFactor.BuyerAddressLblLoc, e)
            Case ActiveItems.BuyerEmail
                MoveLocation(ActiveFactor.BuyerEmailLoc, e)
            Case ActiveItems.BuyerEmailLbl
                MoveLocation(ActiveFactor.BuyerEmailLblLoc, e)
            Case ActiveItems.BuyerFax
                MoveLocation(ActiveFactor.BuyerFaxLoc, e)
            Case ActiveItems.BuyerFaxLbl
                MoveLocation(ActiveFactor.BuyerFaxLblLoc, e)
            Case ActiveItems.BuyerFinancialCode
                MoveLocation(ActiveFactor.BuyerFinancialCodeLoc, e)
            Case ActiveItems.BuyerFinancialCodeLbl
                MoveLocation(ActiveFactor.BuyerFinancialCodeLblLoc, e)
            Case ActiveItems.BuyerSign
                MoveLocation(ActiveFactor.BuyerSignLoc, e)
            Case ActiveItems.BuyerTel
                MoveLocation(ActiveFactor.BuyerTelLoc, e)
            Case ActiveItems.BuyerTelLbl
                MoveLocation(ActiveFactor.BuyerTelLblLoc, e)
            Case ActiveItems.BuyerTitle
                MoveLocation(ActiveFactor.BuyerTitleLoc, e)
            Case ActiveItems.BuyerTitleLbl
                MoveLocation(ActiveFactor.BuyerTitleLblLoc, e)
            Case ActiveItems.BuyerWeb
                MoveLocation(ActiveFactor.BuyerWebLoc, e)
            Case ActiveItems.BuyerWebLbl
                MoveLocation(ActiveFactor.BuyerWebLblLoc, e)
            Case ActiveItems.BuyerShenas
                MoveLocation(ActiveFactor.BuyerShenasLoc, e)
            Case ActiveItems.BuyerShenasLbl
                MoveLocation(ActiveFactor.BuyerShenasLblLoc, e)
            Case ActiveItems.BuyerPosti
                MoveLocation(ActiveFactor.BuyerPostiLoc, e)
            Case ActiveItems.BuyerPostiLbl
                MoveLocation(ActiveFactor.BuyerPostiLblLoc, e)
            Case ActiveItems.DateOf
                MoveLocation(ActiveFactor.DateLoc, e)
            Case ActiveItems.DateOfLbl
                MoveLocation(ActiveFactor.DateLblLoc, e)
            Case ActiveItems.Description
                MoveLocation(ActiveFactor.DescriptionLoc, e)
            Case ActiveItems.DescriptionLbl
                MoveLocation(ActiveFactor.DescriptionLblLoc, e)
            Case ActiveItems.DescriptionLine
                ' DescriptionWidth and the other width and height numbers go to the Integer
                ' overloads. Under the wheel these are bounded by Margin.Height unless Shift is
                ' held; under the arrow keys they are always bounded by Margin.Width.
                MoveLocation(ActiveFactor.DescriptionWidth, e)
            Case ActiveItems.DetailTitleHeight
                MoveLocation(ActiveFactor.DetailTitleHeight, e)
            Case ActiveItems.Avarez
                MoveLocation(ActiveFactor.AvarezLoc, e)
            Case ActiveItems.AvarezLbl
                MoveLocation(ActiveFactor.AvarezLblLoc, e)
            Case ActiveItems.Haml
                MoveLocation(ActiveFactor.HamlLoc, e)
            Case ActiveItems.HamlLbl
                MoveLocation(ActiveFactor.HamlLblLoc, e)
            Case ActiveItems.PrePay
                MoveLocation(ActiveFactor.PrePayLoc, e)
            Case ActiveItems.PrePayLbl
                MoveLocation(ActiveFactor.PrePayLblLoc, e)
            Case ActiveItems.Discont
                MoveLocation(ActiveFactor.DiscontLoc, e)
            Case ActiveItems.DiscontLbl
                MoveLocation(ActiveFactor.DiscontLblLoc, e)
            Case ActiveItems.DiscontTotal
                MoveLocation(ActiveFactor.DiscontTotalLoc, e)
            Case ActiveItems.DiscontTotalLbl
                MoveLocation(ActiveFactor.DiscontTotalLblLoc, e)
            Case ActiveItems.ItemHeight
                MoveLocation(ActiveFactor.ItemHeight, e)
                ' The wheel overload can bring ItemHeight to 0, for example 1 with Delta 120, or
                ' any wrap on wheel down. This check keeps ItemHeight at least 1 after every
                ' event.
                If ActiveFactor.ItemHeight <= 0 Then ActiveFactor.ItemHeight = 1
            Case ActiveItems.Logo
                MoveLocation(ActiveFactor.LogoLoc, e)
            Case ActiveItems.Margin
                ' The margin is resized against the paper through Bound. Its X and Y are still
                ' bounded by its own Width and Height, since the move branches read
                ' ActiveFactor.Margin.
                MoveLocation(ActiveFactor.Margin, e)
            Case ActiveItems.NetPriceLine
                MoveLocation(ActiveFactor.NetPriceWidth, e)
            Case ActiveItems.ZowjKolLine
                MoveLocation(ActiveFactor.ZowjKolWidth, e)
            Case ActiveItems.ZowjInUnitLine
                MoveLocation(ActiveFactor.ZowjInUnitLineWidth, e)
            Case ActiveItems.WidthLine
                MoveLocation(ActiveFactor.WidthWidth, e)
            Case ActiveItems.LenghtLine
                MoveLocation(ActiveFactor.LenghtWidth, e)
            Case ActiveItems.HeighLine
                MoveLocation(ActiveFactor.HeighWidth, e)
            Case ActiveItems.Number
                MoveLocation(ActiveFactor.NumberLoc, e)
            Case ActiveItems.NumberLbl
                MoveLocation(ActiveFactor.NumberLblLoc, e)
            Case ActiveItems.TaxStatusLbl
                MoveLocation(ActiveFactor.TaxStatusLblLoc, e)
            Case ActiveItems.TaxStatus
                MoveLocation(ActiveFactor.TaxStatusLoc, e)
            Case ActiveItems.TaxidLbl
                MoveLocation(ActiveFactor.TaxidLblLoc, e)
            Case ActiveItems.Taxid
                MoveLocation(ActiveFactor.TaxidLoc, e)
            Case ActiveItems.IrTaxidLbl
                MoveLocation(ActiveFactor.IrTaxidLblLoc, e)
            Case ActiveItems.IrTaxid
                MoveLocation(ActiveFactor.IrTaxidLoc, e)
            Case ActiveItems.IrTaxNumLbl
                MoveLocation(ActiveFactor.IrTaxNumLblLoc, e)
            Case ActiveItems.IrTaxNum
                MoveLocation(ActiveFactor.IrTaxNumLoc, e)
            Case ActiveItems.TaxRefLbl
                MoveLocation(ActiveFactor.TaxRefLblLoc, e)
            Case ActiveItems.TaxRef
                MoveLocation(ActiveFactor.TaxRefLoc, e)
            Case ActiveItems.TaxFormTypeLbl
                MoveLocation(ActiveFactor.TaxFormTypeLblLoc, e)
            Case ActiveItems.TaxFormType
                MoveLocation(ActiveFactor.TaxFormTypeLoc, e)
            Case ActiveItems.TolidAzLbl
                MoveLocation(ActiveFactor.TolidAzLblLoc, e)
            Case ActiveItems.TolidAz
                MoveLocation(ActiveFactor.TolidAzLoc, e)
            Case ActiveItems.TolidLbl
                MoveLocation(ActiveFactor.TolidLblLoc, e)
            Case ActiveItems.Tolid
                MoveLocation(ActiveFactor.TolidLoc, e)
            Case ActiveItems.Payable
                MoveLocation(ActiveFactor.PayableLoc, e)
            Case ActiveItems.PayableAlphabet
                MoveLocation(ActiveFactor.PayableAlphabetLoc, e)
            Case ActiveItems.PayableLbl
                MoveLocation(ActiveFactor.PayableLblLoc, e)


            Case ActiveItems.Seller
                MoveLocation(ActiveFactor.SellerLoc, e)
                MoveLocation(ActiveFactor.SellerAddressLoc, e, False)
                MoveLocation(ActiveFactor.SellerAddressLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerEmailLoc, e, False)
                MoveLocation(ActiveFactor.SellerEmailLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerFaxLoc, e, False)
                MoveLocation(ActiveFactor.SellerFaxLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerFinancialCodeLoc, e, False)
                MoveLocation(ActiveFactor.SellerFinancialCodeLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerSignLoc, e, False)
                MoveLocation(ActiveFactor.SellerTelLoc, e, False)
                MoveLocation(ActiveFactor.SellerTelLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerTitleLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerTitleLoc, e, False)
                MoveLocation(ActiveFactor.SellerWebLoc, e, False)
                MoveLocation(ActiveFactor.SellerWebLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerShenasLoc, e, False)
                MoveLocation(ActiveFactor.SellerShenasLblLoc, e, False)
                MoveLocation(ActiveFactor.SellerPostiLoc, e, False)
                MoveLocation(ActiveFactor.SellerPostiLblLoc, e, False)
            Case ActiveItems.SellerAddress
                MoveLocation(ActiveFactor.SellerAddressLoc, e)
            Case ActiveItems.SellerAddressLbl
                MoveLocation(ActiveFactor.SellerAddressLblLoc, e)
            Case ActiveItems.SellerEmail
                MoveLocation(ActiveFactor.SellerEmailLoc, e)
            Case ActiveItems.SellerEmailLbl
                MoveLocation(ActiveFactor.SellerEmailLblLoc, e)
            Case ActiveItems.SellerFax
                MoveLocation(ActiveFactor.SellerFaxLoc, e)
            Case ActiveItems.SellerFaxLbl
                MoveLocation(ActiveFactor.SellerFaxLblLoc, e)
            Case ActiveItems.SellerFinancialCode
                MoveLocation(ActiveFactor.SellerFinancialCodeLoc, e)
            Case ActiveItems.SellerFinancialCodeLbl
                MoveLocation(ActiveFactor.SellerFinancialCodeLblLoc, e)
            Case ActiveItems.SellerSign
                MoveLocation(ActiveFactor.SellerSignLoc, e)
            Case ActiveItems.SellerTel
                MoveLocation(ActiveFactor.SellerTelLoc, e)
            Case ActiveItems.SellerTelLbl
                MoveLocation(ActiveFactor.SellerTelLblLoc, e)
            Case ActiveItems.SellerTitlelbl
                MoveLocation(ActiveFactor.SellerTitleLblLoc, e)
            Case ActiveItems.SellerTitle
                MoveLocation(ActiveFactor.SellerTitleLoc, e)
            Case ActiveItems.SellerWeb
                MoveLocation(ActiveFactor.SellerWebLoc, e)
            Case ActiveItems.SellerWebLbl
                MoveLocation(ActiveFactor.SellerWebLblLoc, e)
            Case ActiveItems.SellerShenas
                MoveLocation(ActiveFactor.SellerShenasLoc, e)
            Case ActiveItems.SellerShenasLbl
                MoveLocation(ActiveFactor.SellerShenasLblLoc, e)
            Case ActiveItems.SellerPosti
                MoveLocation(ActiveFactor.SellerPostiLoc, e)
            Case ActiveItems.SellerPostiLbl
                MoveLocation(ActiveFactor.SellerPostiLblLoc, e)
            Case ActiveItems.SellType
                MoveLocation(ActiveFactor.SellTypeLoc, e)
            Case ActiveItems.ValueSum
                MoveLocation(ActiveFactor.ValueSumLoc, e)
            Case ActiveItems.SellTypeLbl
                MoveLocation(ActiveFactor.SellTypeLblLoc, e)
            Case ActiveItems.Sum
                MoveLocation(ActiveFactor.SumLoc, e)
            Case ActiveItems.SumLbl
                MoveLocation(ActiveFactor.SumLblLoc, e)
            Case ActiveItems.SumLine
                MoveLocation(ActiveFactor.SumWidth, e)
            Case ActiveItems.Summary
                MoveLocation(ActiveFactor.SummaryLoc, e)
                ' Summary carries the totals fields with it; as with the other blocks, only
                ' SummaryLoc can be resized through this case.
                MoveLocation(ActiveFactor.SumLoc, e, False)
                MoveLocation(ActiveFactor.SumLblLoc, e, False)
                MoveLocation(ActiveFactor.PayableLoc, e, False)
                MoveLocation(ActiveFactor.PayableLblLoc, e, False)
                MoveLocation(ActiveFactor.AvarezLoc, e, False)
                MoveLocation(ActiveFactor.AvarezLblLoc, e, False)
                MoveLocation(ActiveFactor.HamlLoc, e, False)
                MoveLocation(ActiveFactor.HamlLblLoc, e, False)
                MoveLocation(ActiveFactor.PrePayLoc, e, False)
                MoveLocation(ActiveFactor.PrePayLblLoc, e, False)
                MoveLocation(ActiveFactor.DiscontLoc, e, False)
                MoveLocation(ActiveFactor.DiscontLblLoc, e, False)
                MoveLocation(ActiveFactor.ValueSumLoc, e, False)
                MoveLocation(ActiveFactor.SellTypeLoc, e, False)
                MoveLocation(ActiveFactor.SellTypeLblLoc, e, False)
                MoveLocation(ActiveFactor.DiscontTotalLoc, e, False)
                MoveLocation(ActiveFactor.DiscontTotalLblLoc, e, False)
            Case ActiveItems.Title
                MoveLocation(ActiveFactor.TitleLoc, e)
            Case ActiveItems.GrandTotalLine
                MoveLocation(ActiveFactor.GrandTotalWidth, e)
            Case ActiveItems.MaliatAvarezLine
                MoveLocation(ActiveFactor.MaliatAvarezWidth, e)
            Case ActiveItems.DiscontTotalLine
                MoveLocation(ActiveFactor.DiscontTotalWidth, e)
            Case ActiveItems.DiscontLine
                MoveLocation(ActiveFactor.DiscontWidth, e)
            Case ActiveItems.DetailHamlLine
                MoveLocation(ActiveFactor.DetailHamlWidth, e)
            Case ActiveItems.TotalPriceLine
                MoveLocation(ActiveFactor.TotalPriceWidth, e)
            Case ActiveItems.UnitLine
                MoveLocation(ActiveFactor.UnitWidth, e)
            Case ActiveItems.ValueLine
                MoveLocation(ActiveFactor.ValueWidth, e)

        End Select
        ' Runs once per wheel or key event, after every field of a block has been shifted, and
        ' also when no case matched.
        SetLocations()
    End Sub

    ''' <summary>
    ''' The Painting flag makes any Paint that arrives during a running pass return at once, and an
    ''' empty clip rectangle means there is nothing to draw. CalculatePages runs before DrawPage on
    ''' every paint, not only when the layout changes.
    ''' </summary>
    Private Sub pnlPaper_Paint(sender As Object, e As PaintEventArgs) Handles pnlPaper.Paint
        'On Design mode, if you need refresh paneh later, close and reopen the form
        If Painting = True OrElse e.ClipRectangle.Width = 0 OrElse e.ClipRectangle.Height = 0 Then Exit Sub
        Painting = True
        CalculatePages()
        DrawPage(e.Graphics, True)
        Painting = False
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' When BypassKey is set, the next KeyPress is marked handled so its character goes no further.
    ''' The flag is then cleared, so only that one key is swallowed.
    ''' </summary>
    Private Sub me_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If Me.DesignMode = False AndAlso BypassKey Then
            e.Handled = True
            BypassKey = False
        End If
    End Sub

    ''' <summary>
    ''' Applies one arrow press as a step of 1, with Shift alone resizing and any other modifier
    ''' state moving. Resize False stops only the size changes. Keys other than the four arrows
    ''' leave Loc and e.Handled as they were.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Rectangle, ByVal e As KeyEventArgs, Optional Resize As Boolean = True)
        If DefineFactor = False Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Up
                ' e.Modifiers must equal Shift exactly, so Shift with Ctrl or Alt moves the field
                ' instead of resizing it. With Shift, Up and Down keep the height between 2 and
                ' Bound.Height (the paper for the margin). Without Shift, Y stays between 0 and
                ' Margin.Height.
                If e.Modifiers = Keys.Shift Then
                    'Height Of Line
                    If Resize AndAlso Loc.Height > 2 Then Loc.Height -= 1
                Else
                    If Loc.Y > 0 Then Loc.Y -= 1
                End If
                e.Handled = True
            Case Keys.Down
                If e.Modifiers = Keys.Shift Then
                    'Height Of Line
                    If Resize AndAlso Loc.Height < Bound.Height Then Loc.Height += 1
                Else
                    ' Y can reach Margin.Height itself, because the check comes before the
                    ' increment.
                    If Loc.Y < ActiveFactor.Margin.Height Then Loc.Y += 1
                End If
                e.Handled = True
            Case Keys.Left
                If e.Modifiers = Keys.Shift Then
                    If Resize AndAlso Loc.Width > 5 Then
                        Loc.Width -= 1
                        ' With PrintRecForAccNo on, these items shrink by an extra 11, 10 or 9, so
                        ' 12, 11 or 10 per key, but only while the width after the first step is
                        ' above 20. Example: width 30 on BuyerFinancialCode gives 29 and then 18;
                        ' width 21 gives 20 and stops there.
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso Loc.Width > 20 AndAlso (ActiveItem = ActiveItems.BuyerFinancialCode OrElse ActiveItem = ActiveItems.SellerFinancialCode) Then Loc.Width -= 11
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso Loc.Width > 20 AndAlso (ActiveItem = ActiveItems.BuyerShenas OrElse ActiveItem = ActiveItems.SellerShenas) Then Loc.Width -= 10
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso Loc.Width > 20 AndAlso (ActiveItem = ActiveItems.BuyerPosti OrElse ActiveItem = ActiveItems.SellerPosti) Then Loc.Width -= 9
                    End If
                Else
                    If Loc.X > 0 Then Loc.X -= 1
                    ' Pulls an X already beyond Paper.Width back so that the field's right edge
                    ' sits on Paper.Width.
                    If Loc.X > Paper.Width Then Loc.X = Paper.Width - Loc.Width
                End If
                e.Handled = True
            Case Keys.Right
                If e.Modifiers = Keys.Shift Then
                    ' Bound is checked only before the first step, so the extra 11, 10 or 9 can
                    ' leave the width above Bound.Width. Example: Bound.Width 100 and width 99 on
                    ' SellerShenas gives 100 and then 110.
                    If Resize AndAlso Loc.Width < Bound.Width Then
                        Loc.Width += 1
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso (ActiveItem = ActiveItems.BuyerFinancialCode OrElse ActiveItem = ActiveItems.SellerFinancialCode) Then Loc.Width += 11
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso (ActiveItem = ActiveItems.BuyerShenas OrElse ActiveItem = ActiveItems.SellerShenas) Then Loc.Width += 10
                        If SharedData.AppConfig.Factor.PrintRecForAccNo AndAlso (ActiveItem = ActiveItems.BuyerPosti OrElse ActiveItem = ActiveItems.SellerPosti) Then Loc.Width += 9
                    End If
                Else
                    ' X can reach Margin.Width itself, which matches the maximum the wheel gives.
                    If Loc.X < ActiveFactor.Margin.Width Then Loc.X += 1
                End If
                e.Handled = True
        End Select
        ' The help text changes only for an arrow key, while the info line below is refreshed for
        ' every key.
        If e.Handled = True Then tspHelp.Text = "فلش‌ها = حركت | فلش چپ و راست همراه با Shift = تغییر عرض | فلش بالا و پایین همراه با Shift = تغییر ارتفاع | فلش همراه Ctrl = انتخاب عنوان بعدی/قبلی"
        tspInfo.Text = RectToStr(Loc)
    End Sub

    ''' <summary>
    ''' Treats Left and Up as a decrease and Right and Down as an increase, 1 per key, with
    ''' Margin.Width as the upper bound for every item. The wheel overload, by contrast, uses
    ''' Margin.Height when Shift is not held. A decrease stops at 1 rather than 0, so a value of 1
    ''' stays 1.
    ''' </summary>
    Private Sub MoveLocation(ByRef Loc As Integer, ByVal e As KeyEventArgs)
        If DefineFactor = False Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Left, Keys.Up
                If Loc > 1 Then Loc -= 1
                e.Handled = True
            Case Keys.Right, Keys.Down
                ' A negative value first becomes 0 and then steps to 1 in the same press; for
                ' example, -4 gives 1.
                If Loc < 0 Then Loc = 0
                If Loc < ActiveFactor.Margin.Width Then Loc += 1
                e.Handled = True
        End Select
        If e.Handled = True Then tspHelp.Text = "فلش چپ و راست = حركت به چپ و راست"
        tspInfo.Text = Loc.ToString
    End Sub

End Class
