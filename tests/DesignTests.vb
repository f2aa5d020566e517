Imports AccWin.AccReports
Imports AccWin.AccTools
Imports AccWin.AccTools.DefinitionTools
Imports Xunit

<Collection("UI")>
Public Class DesignTests

    ''' <summary>
    ''' Pixels per millimetre at 96 DPI, about 3.78, used to turn layout millimetres into screen
    ''' pixels.
    ''' </summary>
    Const DPM = 96 / 25.4

    Public Sub New()
        FreshDatabase()
        AddInvoice(1, 3)
    End Sub

    ''' <summary>Runs Test on the design mode of invoice 1's layout.</summary>
    Private Shared Sub Design(Test As Action(Of FactorPrintM, FactorDefinitionType))
        ' ShowDialog(Nothing, True) opens the layout in design mode without an invoice, and
        ' ActiveFactor is the live layout object, so the test sees every change the form makes.
        Using f As New FactorPrintM
            ShowAndRun(f, Function(x) x.ShowDialog(Nothing, True), Sub(x) Test(x, CType(Member(x, "ActiveFactor"), FactorDefinitionType)))
        End Using
    End Sub

    ''' <summary>The page panel's mouse event at the pixel of the point X, Y (mm inside the margin).</summary>
    Private Shared Sub Mouse(f As FactorPrintM, Method As String, X As Double, Y As Double)
        ' The pixel is (mm + margin) * zoom * DPM. For example, at zoom 1 with a margin X of 10, X
        ' = 134 gives CInt(144 * 3.78) = 544.
        Dim z = CSng(Member(f, "ZoomRatio")) * DPM, m = CType(Member(f, "ActiveFactor"), FactorDefinitionType).Margin
        Raise(CType(Member(f, "pnlPaper"), Control), Method, New MouseEventArgs(MouseButtons.Left, 1, CInt((X + m.X) * z), CInt((Y + m.Y) * z), 0))
    End Sub

    <Fact>
    Public Sub ClickSelectsAndDragMoves()
        Design(Sub(f, a)
                   ' The default title box starts at X 83 and is 103 wide, so the point 134, 4
                   ' falls inside it. Releasing 10 mm further right moves the box from 83 to 93.
                   Mouse(f, "OnMouseDown", 134, 4)
                   Assert.Equal(ActiveItems.Title, f.ActiveItem)
                   Mouse(f, "OnMouseUp", 144, 4)
                   Assert.Equal(New Rectangle(93, 0, 103, 8), a.TitleLoc)
                   ' The second column line from the left of the table.
                   Mouse(f, "OnMouseDown", a.GrandTotalWidth + a.MaliatAvarezWidth, a.DetailLoc.Y + 30)
                   Assert.Equal(ActiveItems.MaliatAvarezLine, f.ActiveItem)
               End Sub)
    End Sub

    <Fact>
    Public Sub ArrowKeysMoveResizeAndStep()
        Design(Sub(f, a)
                   f.ActiveItem = ActiveItems.Title
                   ' An arrow alone moves the selection by 1 mm (83 to 84), Shift with an arrow
                   ' resizes it (width 103 to 104), and Control with an arrow steps to another
                   ' item.
                   Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Right))
                   Assert.Equal("X:84   Y:0   W:103   H:8", f.tspInfo.Text)
                   Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Right Or Keys.Shift))
                   Assert.Equal(New Rectangle(84, 0, 104, 8), a.TitleLoc)
                   Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Down Or Keys.Control))
                   Assert.Equal(ActiveItems.NumberLbl, f.ActiveItem)
               End Sub)
    End Sub

    <Fact>
    Public Sub WheelMovesTheSelectedItemDown()
        Design(Sub(f, a)
                   ' Rectangle is a structure, so these are copies that keep the positions from
                   ' before the wheel.
                   Dim sellType = a.SellTypeLoc, valueSum = a.ValueSumLoc
                   For Each item In {ActiveItems.SellType, ActiveItems.ValueSum}
                       f.ActiveItem = item
                       ' A delta of -120 is one notch down. Only the active item moves, so each
                       ' item is selected before its own notch.
                       Raise(CType(Member(f, "pnlPaper"), Control), "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 10, 10, -120))
                   Next
                   sellType.Y += 1
                   valueSum.Y += 1
                   Assert.Equal({sellType, valueSum}, {a.SellTypeLoc, a.ValueSumLoc})
               End Sub)
    End Sub

    <Fact>
    Public Sub FontItemTakesTheDialogsFont()
        Design(Sub(f, a)
                   Dim dialog = CType(Member(f, "FontSelect"), FontDialog), chosen As New Font("Tahoma", 20, FontStyle.Italic)
                   ' The box is closed with OK once its font is chosen.
                   Dim boxes = CloseBoxes()
                   ' Each tick sets the chosen font on the dialog, so when the box is closed with
                   ' OK the menu item takes that font.
                   AddHandler boxes.Tick, Sub() dialog.Font = chosen
                   f.miFontTitle.PerformClick()
                   ' The timer is stopped so that it closes no box opened later in another test.
                   boxes.Stop()
                   Assert.Equal(chosen, a.TitleFont)
               End Sub)
    End Sub

    <Fact>
    Public Sub ZoomItemsSizeThePage()
        Design(Sub(f, a)
                   Dim page = CType(Member(f, "pnlPaper"), Control), main = f.pnlMain.ClientSize
                   f.miZoom50.PerformClick()
                   ' At 50 % zoom the 297 mm page width becomes CInt(297 * 3.78 * 0.5) = 561
                   ' pixels.
                   Assert.Equal(CInt(297 * DPM * 0.5), page.Width)
                   f.miFullPage.PerformClick()
                   ' Full page fits the page inside the main panel and fills it to within 20
                   ' pixels on at least one side.
                   Assert.True(page.Width <= main.Width AndAlso page.Height <= main.Height AndAlso (page.Width > main.Width - 20 OrElse page.Height > main.Height - 20))
               End Sub)
    End Sub

    <Fact>
    Public Sub MarginsAndInitialStates()
        Design(Sub(f, a)
                   f.miMargins.PerformClick()
                   Assert.Equal(ActiveItems.Margin, f.ActiveItem)
                   ' The margin grows within the paper.
                   Dim margin = a.Margin
                   ' With the margin selected, Shift with an arrow grows its size by 1 mm in each
                   ' direction.
                   Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Right Or Keys.Shift))
                   Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Down Or Keys.Shift))
                   Assert.Equal(margin.Size + New Size(1, 1), a.Margin.Size)
                   Dim defaults = CType(Member(f, "DefaultDef"), String())
                   For Each item In {f.miInitialState, f.miInitialState2}
                       ' TitleLoc is moved first, so a reset that writes the default back can be
                       ' seen in the text.
                       a.TitleLoc.X = 5
                       item.PerformClick()
                       ' DefaultDef holds two default texts: miInitialState restores the first and
                       ' miInitialState2 the second.
                       Assert.StartsWith(defaults(If(item Is f.miInitialState, 0, 1)), CStr(Member(f, "FormDefinition")))
                   Next
               End Sub)
    End Sub

End Class
