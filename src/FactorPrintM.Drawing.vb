' Draws the parts of an invoice layout onto a Graphics surface: a tilted text watermark, an image
' watermark, text fields, a row of boxed single characters, images, outlined or filled rectangles
' and separator lines. It also has hit-testing and mouse helpers for the layout designer. Most
' routines follow the same rules: an item 2 pixels high or less is skipped unless DefineFactor is
' set, positions are shifted by ActiveFactor.Margin, and when DefineFactor is set the active item
' is outlined with ActivePen. Fonts are rebuilt on each call, scaled by ZoomRatio, and disposed
' after use, while the brushes, pens and StrFormat are shared fields. Every drawing function
' returns True on all paths.
Imports FenletorLib
Imports AccWin.AccTools
Imports AccData
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class FactorPrintM
    Inherits AccWin.AccTools.BaseFormRad
    '#Region "رسم"
    'رسم واتر مارک به صورت متن مورب
    Public Function DrawText45(gr As Graphics, IsActive As Boolean, ItemFont As Font, Loc As Rectangle, Text As String) As Boolean
        If Text Is Nothing Then Return True
        Text = Text.Trim
        ' A band collapsed to 2 pixels or less is a hidden item, so it is drawn only while
        ' DefineFactor is set.
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Return True


        ' The configured transparency becomes the alpha channel, so the watermark shows through
        ' whatever is drawn over it.
        Dim wtBrsh As New SolidBrush(Color.FromArgb(SharedData.AppConfig.Factor.WatermarkTransparency, Color.DarkGoldenrod))

        Dim rect As RectangleF
        ' The X offset is negated here, unlike the other routines, which add the margin instead.
        rect.X = -Loc.X
        rect.Y = Loc.Y
        rect.Width = Loc.Width
        rect.Height = Loc.Height

        If rect.Width <= 0 Then
            GoTo EndOfFunc
        End If
        Dim rpt As Point
        rpt = New Point((rect.Width + rect.X) / 2, (rect.Height + rect.Y) / 2)

        ' Set the RenderingOrigin property.
        gr.RenderingOrigin = rpt
        ' The watermark font size is the item font size times ZoomRatio times the configured
        ' watermark size multiplier.
        Dim FN As Font = New Font(ItemFont.FontFamily, ItemFont.Size * ZoomRatio * SharedData.AppConfig.Factor.WatermarkSize, ItemFont.Style, ItemFont.Unit, ItemFont.GdiCharSet)
        ' The Paper width and height pair picks a fixed translation so the rotated text sits well
        ' on that sheet. Any pair not listed uses the last branch.
        If Paper.Width = 148 AndAlso Paper.Height = 210 Then
            gr.TranslateTransform(-70, rect.Height / 2 - 10)
        ElseIf Paper.Width = 210 AndAlso Paper.Height = 148 Then
            gr.TranslateTransform(-40, rect.Height / 2 + 30)
        ElseIf Paper.Width = 210 AndAlso Paper.Height = 297 Then
            gr.TranslateTransform(-90, rect.Height / 2 - 20)
        ElseIf Paper.Width = 297 AndAlso Paper.Height = 210 Then
            gr.TranslateTransform(-40, rect.Height / 2 + 20)
        ElseIf Paper.Width = 297 AndAlso Paper.Height = 420 Then
            gr.TranslateTransform(-120, rect.Height / 2 - 40)
        Else
            gr.TranslateTransform(-40, rect.Height / 2 + 20)
        End If
        ' Rotating by the negated configured angle tilts the text the other way from GDI+'s
        ' clockwise default.
        gr.RotateTransform(-SharedData.AppConfig.Factor.WatermarkDegre)
        gr.SmoothingMode = SmoothingMode.HighQuality
        ' StrFormat is a shared field, so setting center alignment here also changes how later
        ' DrawText calls that use StrFormat lay out their text.
        StrFormat.Alignment = StringAlignment.Center
        StrFormat.LineAlignment = StringAlignment.Center
        gr.DrawString(Text, FN, wtBrsh, rect, StrFormat)
        FN.Dispose() : FN = Nothing
        ' The translation and this final rotation stay on gr after return, so any later drawing on
        ' the same Graphics inherits them.
        gr.RotateTransform(SharedData.AppConfig.Factor.WatermarkDegre + 10)
EndOfFunc:
        wtBrsh.Dispose()
        Return True
    End Function
    'رسم ستون متن
    Function DrawText(gr As Graphics, IsActive As Boolean, ItemFont As Font, Loc As Rectangle, Text As String, Optional Container As Rectangle = Nothing) As Boolean
        ' Minimum sizes of 5 by 3 keep an empty or negative field visible instead of dropping it.
        If Loc.Width <= 0 Then Loc.Width = 5
        If Loc.Height <= 0 Then Loc.Height = 3

        If Text Is Nothing Then Return True
        Text = Text.Trim
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Return True
        Dim brsh_ = Brsh
        ' An item lying fully outside a non-empty Container is drawn in gray on screen and not
        ' drawn at all when printing.
        If Container.Width <> 0 AndAlso Not Loc.IntersectsWith(Container) Then
            If _IsScreen Then
                brsh_ = GrayBrsh
            Else
                Return True
            End If
        End If
        ' On screen, a hidden item (height 2 or less) is drawn in gray so the designer can still
        ' see it.
        If Loc.Height <= 2 Then brsh_ = GrayBrsh
        ' On screen, an empty field shows a placeholder text, so the field can still be found and
        ' selected.
        If Text.Trim.Length <= 0 AndAlso _IsScreen Then Text = "«خالی»"
        Dim rect As RectangleF
        rect.X = Loc.X + ActiveFactor.Margin.Left
        rect.Y = Loc.Y + ActiveFactor.Margin.Top
        rect.Width = Loc.Width
        rect.Height = Loc.Height

        If rect.Width > 0 Then
            Dim FN As Font = New Font(ItemFont.FontFamily, ItemFont.Size * ZoomRatio, ItemFont.Style, ItemFont.Unit, ItemFont.GdiCharSet)
            gr.DrawString(Text, FN, brsh_, rect, StrFormat)
            FN.Dispose() : FN = Nothing
            If DefineFactor Then
                If IsActive Then DrawRoundedRectangle(gr, ActivePen, rect, SharedData.AppConfig.Factor.PrintRecCorners)
            End If

        ElseIf DefineFactor Then
            ' When the width is zero, the active item is still marked with a vertical line at its
            ' left edge.
            If IsActive Then gr.DrawLine(ActivePen, rect.X, rect.Y, rect.X, rect.Y + rect.Height)
        End If

        Return True
    End Function
    'رسم فاکتور مشتری
    Function DrawTextWithRec(gr As Graphics, IsActive As Boolean, ItemFont As Font, Loc As Rectangle, Text As String, Container As Rectangle, MaxDigit As Integer) As Boolean
        If Text Is Nothing Then Return True
        Text = Text.Trim
        ' The width is rounded to a whole multiple of MaxDigit so every box is the same size. For
        ' example, width 103 with MaxDigit 5 gives CInt(20.6) = 21, so the width becomes 105.
        Loc.Width = MaxDigit * CInt(Loc.Width / MaxDigit)
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Return True
        Dim brsh_ = Brsh
        If Container.Width <> 0 AndAlso Not Loc.IntersectsWith(Container) Then
            If _IsScreen Then
                brsh_ = GrayBrsh
            Else
                Return True
            End If
        End If
        If Text.Trim.Length <= 0 AndAlso _IsScreen Then Text = "«خالی»"
        Dim rect As RectangleF
        rect.X = Loc.X + ActiveFactor.Margin.Left
        rect.Y = Loc.Y + ActiveFactor.Margin.Top
        rect.Width = Loc.Width
        rect.Height = Loc.Height

        If rect.Width > 0 Then
            Dim FN As Font = New Font(ItemFont.FontFamily, ItemFont.Size * ZoomRatio, ItemFont.Style, ItemFont.Unit, ItemFont.GdiCharSet)
            ' From here on, rect is one character box, and the loop moves it right one box width
            ' per step.
            rect.Width = rect.Width / MaxDigit
            For x = 1 To MaxDigit
                Dim rct As New Rectangle(rect.X, rect.Y, rect.Width, rect.Height)
                gr.DrawRectangle(MyPen, rct)
                ' Characters are right-aligned into the boxes. With MaxDigit 5 and Text "123",
                ' boxes 1 and 2 stay empty and boxes 3 to 5 get "1", "2" and "3". A longer text
                ' such as "1234567" shows only its last five characters, "34567".
                If MaxDigit - x + 1 <= Text.Length Then
                    gr.DrawString(Text.Substring(Text.Length - MaxDigit + x - 1, 1), FN, brsh_, rect, StrFormat)
                End If
                rect.X = rect.X + rect.Width
            Next
            FN.Dispose() : FN = Nothing
            If DefineFactor Then
                If IsActive Then
                    ' rect was changed by the loop, so it is rebuilt from Loc before the whole
                    ' group is outlined.
                    rect.X = Loc.X + ActiveFactor.Margin.Left
                    rect.Y = Loc.Y + ActiveFactor.Margin.Top
                    rect.Width = Loc.Width
                    rect.Height = Loc.Height
                    DrawRoundedRectangle(gr, ActivePen, rect, SharedData.AppConfig.Factor.PrintRecCorners)
                End If
            End If
        ElseIf DefineFactor Then
            If IsActive Then gr.DrawLine(ActivePen, rect.X, rect.Y, rect.X, rect.Y + rect.Height)
        End If
        Return True
    End Function
    'رسم تصویر
    Function DrawImage(gr As Graphics, IsActive As Boolean, Loc As Rectangle, ByRef Image As Bitmap) As Boolean
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Return True
        Dim rect As RectangleF
        rect.X = Loc.X + ActiveFactor.Margin.Left
        rect.Y = Loc.Y + ActiveFactor.Margin.Top
        rect.Width = Loc.Width
        rect.Height = Loc.Height

        If rect.Width > 0 Then
            If Image IsNot Nothing Then
                Try
                    gr.DrawImage(Image, rect.X, rect.Y, rect.Width, rect.Height) 'مهم غیر از این عبارت به خط زیر تبدیل نشود به دلیل همپوشانی حاشیه ها
                Catch ex As Exception
                    ' A bad image only logs an error and shows a message, so the rest of the page
                    ' still draws.
                    ReportErrors(ex, "", True)
                    azExceptionShow.Show(ex, "خطا", "وضعیت پیش بینی نشده احتمالا فایل داده شده تصویر نیست.")
                End Try
            End If
            If DefineFactor Then
                If IsActive Then gr.DrawRectangle(ActivePen, rect.X, rect.Y, rect.Width, rect.Height)
            End If
        ElseIf DefineFactor Then
            If IsActive Then gr.DrawLine(ActivePen, rect.X, rect.Y, rect.X, rect.Y + rect.Height)
        End If

        Return True
    End Function
    'رسم واتر مارک به صورت تصویر
    Function DrawWatermarkImage(gr As Graphics, Loc As Rectangle, ImageFile() As Byte) As Boolean
        If ImageFile Is Nothing Then Return True
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Return True
        Dim rect As RectangleF
        ' No margin is added here, so the watermark image is placed at Loc's raw position.
        rect.X = Loc.X
        rect.Y = Loc.Y
        rect.Width = Loc.Width
        rect.Height = Loc.Height

        If rect.Width > 0 AndAlso ImageFile IsNot Nothing Then
            Using mStream As New System.IO.MemoryStream(ImageFile)
                Try
                    ' Each pixel is copied with its original alpha replaced by the configured
                    ' transparency, so any transparency already in the source image is lost.
                    Dim OLDImage As Bitmap = Bitmap.FromStream(mStream)
                    Dim WatermarkImage = New Bitmap(OLDImage.Width, OLDImage.Height)
                    For i = 0 To WatermarkImage.Height - 1
                        For j = 0 To WatermarkImage.Width - 1
                            Dim clr = OLDImage.GetPixel(j, i)
                            clr = Color.FromArgb(SharedData.AppConfig.Factor.WatermarkTransparency, clr.R, clr.G, clr.B)
                            WatermarkImage.SetPixel(j, i, clr)
                        Next
                    Next
                    ' The scaled bitmap is drawn first and only then are both bitmaps disposed.
                    gr.DrawImage(WatermarkImage, rect.X, rect.Y, rect.Width, rect.Height) 'مهم غیر از این عبارت به خط زیر تبدیل نشود به دلیل همپوشانی حاشیه ها
                    WatermarkImage.Dispose() : OLDImage.Dispose()
                Catch ex As Exception
                    ReportErrors(ex, "", True)
                    azExceptionShow.Show(ex, "خطا", "وضعیت پیش بینی نشده احتمالا فایل داده شده تصویر نیست.")
                End Try
            End Using
        End If

        Return True
    End Function
    Sub FillSellBuyRectangle(ByVal objGraphics As Graphics, Loc As RectangleF)
        objGraphics.FillRectangle(ActiveFactor.SellerBackground, Loc)
    End Sub
    Sub FillEvenRectangle(ByVal objGraphics As Graphics, Loc As RectangleF)
        objGraphics.FillRectangle(ActiveFactor.EvenBackground, Loc)
    End Sub
    Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal UsePen As Pen, ByVal Loc As RectangleF, ByVal m_diameter As Integer)

        ' The corner diameter is clamped to the width and height, so the arcs never overlap beyond
        ' the box.
        If m_diameter > Loc.Width Then m_diameter = Loc.Width
        If m_diameter > Loc.Height Then m_diameter = Loc.Height
        ' leftTop is a single diameter-sized square. It is moved to each corner in turn, clockwise
        ' from the top-left.
        Dim leftTop As RectangleF = New RectangleF(Loc.Location, New Size(m_diameter, m_diameter))

        If m_diameter > 0 Then
            ' The arcs span 180–270, 270–360, 0–90 and 90–180 degrees for the four corners, and
            ' each straight edge runs between the arc ends. For example, diameter 10 on a box at
            ' 0,0 that is 100 wide gives a top edge from X 5 to X 95. A diameter of 0 draws a
            ' plain rectangle.
            objGraphics.DrawArc(UsePen, leftTop, 180.0F, 90.0F)
        End If
        objGraphics.DrawLine(UsePen, Loc.X + CInt(m_diameter / 2.0F), Loc.Y, Loc.X + Loc.Width - CInt(m_diameter / 2.0F), Loc.Y)

        leftTop.X = Loc.Right - m_diameter

        If m_diameter > 0 Then objGraphics.DrawArc(UsePen, leftTop, 270.0F, 90.0F)
        objGraphics.DrawLine(UsePen, Loc.X + Loc.Width, Loc.Y + CInt(m_diameter / 2.0F), Loc.X + Loc.Width, Loc.Y + Loc.Height - CInt(m_diameter / 2.0F))

        leftTop.Y = Loc.Bottom - m_diameter

        If m_diameter > 0 Then objGraphics.DrawArc(UsePen, leftTop, 0.0F, 90.0F)
        objGraphics.DrawLine(UsePen, Loc.X + CInt(m_diameter / 2.0F), Loc.Y + Loc.Height, Loc.X + Loc.Width - CInt(m_diameter / 2.0F), Loc.Y + Loc.Height)

        leftTop.X = Loc.Left
        If m_diameter > 0 Then objGraphics.DrawArc(UsePen, leftTop, 90.0F, 90.0F)
        objGraphics.DrawLine(UsePen, Loc.X, Loc.Y + CInt(m_diameter / 2.0F), Loc.X, Loc.Y + Loc.Height - CInt(m_diameter / 2.0F))

    End Sub

    '#End Region
    '#Region "رسم کادر"
    Private Sub DrawRectangle(gr As Graphics, IsActive As Boolean, Loc As Rectangle)
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Exit Sub
        Loc.X = Loc.X + ActiveFactor.Margin.Left
        Loc.Y = Loc.Y + ActiveFactor.Margin.Top
        ' ActivePen is used only for the active item while DefineFactor is set. In every other
        ' case the normal pen is used.
        If DefineFactor Then
            If IsActive Then
                DrawRoundedRectangle(gr, ActivePen, Loc, SharedData.AppConfig.Factor.PrintRecCorners)
            Else
                DrawRoundedRectangle(gr, MyPen, Loc, SharedData.AppConfig.Factor.PrintRecCorners)
            End If
        Else
            DrawRoundedRectangle(gr, MyPen, Loc, SharedData.AppConfig.Factor.PrintRecCorners)
        End If
    End Sub
    Private Sub DrawRectangleFill(gr As Graphics, Loc As Rectangle)
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Exit Sub
        Loc.X = Loc.X + ActiveFactor.Margin.Left
        Loc.Y = Loc.Y + ActiveFactor.Margin.Top
        ' The integer Rectangle widens to RectangleF when passed to the fill helper.
        FillSellBuyRectangle(gr, Loc)
    End Sub
    Private Sub DrawRectangleFillEven(gr As Graphics, Loc As Rectangle)
        If Loc.Height <= 2 AndAlso Not DefineFactor Then Exit Sub
        Loc.X = Loc.X + ActiveFactor.Margin.Left
        Loc.Y = Loc.Y + ActiveFactor.Margin.Top
        FillEvenRectangle(gr, Loc)
    End Sub

    '#End Region
    '#Region "رسم خط"
    'رسم خطوط جداکننده
    Private Sub DrawLine(gr As Graphics, IsActive As Boolean, Left As Integer, Top As Integer, Right As Integer, Bottom As Integer)
        ' Both end points get the same margin shift as the other shapes, so lines stay aligned
        ' with the boxes.
        Left = Left + ActiveFactor.Margin.Left
        Top = Top + ActiveFactor.Margin.Top
        Right = Right + ActiveFactor.Margin.Left
        Bottom = Bottom + ActiveFactor.Margin.Top
        If DefineFactor Then
            If IsActive Then
                gr.DrawLine(ActivePen, Left, Top, Right, Bottom)
                Exit Sub
            End If
        End If
        gr.DrawLine(MyPen, Left, Top, Right, Bottom)
    End Sub

    '#End Region
    Private Sub pnlPaper_LostFocus(sender As Object, e As EventArgs) Handles pnlPaper.LostFocus
        ' This runs only when focus moved to another control on this form. It clears the active
        ' item and repaints so the highlight outline disappears.
        If Me.ContainsFocus Then
            ActiveItem = ActiveItems.None
            Me.Refresh()
        End If

    End Sub
    '#Region "مدیریت ماوس"
    Private Function VertLineContains(ByVal y1 As Integer, ByVal y2 As Integer, ByVal x As Integer, ByVal P As Point) As Boolean
        ' The hit test allows 1 pixel on either side of the line, and the ends are inclusive. For
        ' x = 50, a point at X 51 hits and a point at X 52 misses.
        Return (P.X <= x + 1 AndAlso P.X >= x - 1) AndAlso (P.Y >= y1) AndAlso Not (P.Y > y2)
    End Function
    Private Function HorizLineContains(ByVal x1 As Integer, ByVal x2 As Integer, ByVal y As Integer, ByVal P As Point) As Boolean
        Return (P.X >= x1) AndAlso (P.X <= x2) AndAlso (P.Y >= y - 1) AndAlso Not (P.Y > y + 1)
    End Function
    Private Sub pnlPaper_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlPaper.MouseDown
        ' Only single left-button presses in design mode go on. Double clicks and other buttons
        ' are ignored.
        If Not DefineFactor OrElse e.Button <> Windows.Forms.MouseButtons.Left OrElse e.Clicks > 1 Then Exit Sub
        ' The press location is recorded and AbortClick is reset before the click handler runs, so
        ' that handler starts from a fresh state.
        MouseDownStart = e.Location
        AbortClick = False
        pnlPaper_Click(sender, e)
    End Sub
End Class
