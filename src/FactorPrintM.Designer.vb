<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FactorPrintM
    Inherits AccTools.BaseFormRad

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ToolStripContainer2 = New System.Windows.Forms.ToolStripContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tspHelp = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlPaper = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnPrint = New System.Windows.Forms.ToolStripButton()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miMargins = New System.Windows.Forms.ToolStripMenuItem()
        Me.miInitialState = New System.Windows.Forms.ToolStripMenuItem()
        Me.miInitialState2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.miSampleForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.فرمت1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miZoom30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miZoom200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFullPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtZoom = New System.Windows.Forms.ToolStripTextBox()
        Me.miFonts = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miFontTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontLable = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontVerticalTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontSellerName = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontBuyerName = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontSummaryText = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontSummaryDigit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontPayableText = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontPayableDigit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontPayableAlphabet = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontDescriptionlbl = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontDescription = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.miFontDetailTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontDetailText = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFontDetailDigit = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPagePrev = New System.Windows.Forms.ToolStripButton()
        Me.cbPageNumber = New System.Windows.Forms.ToolStripComboBox()
        Me.lblPageCount = New System.Windows.Forms.ToolStripLabel()
        Me.btnPageNext = New System.Windows.Forms.ToolStripButton()
        Me.miFile = New System.Windows.Forms.ToolStripDropDownButton()
        Me.txtFileName = New System.Windows.Forms.ToolStripTextBox()
        Me.btnSaveFile = New System.Windows.Forms.ToolStripButton()
        Me.btnLoadFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripContainer2.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer2.ContentPanel.SuspendLayout()
        Me.ToolStripContainer2.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'ToolStripContainer2
        '
        Me.ToolStripContainer2.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        Me.ToolStripContainer2.ContentPanel.Controls.Add(Me.pnlMain)
        Me.ToolStripContainer2.ContentPanel.Size = New System.Drawing.Size(1000, 653)
        Me.ToolStripContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer2.Name = "ToolStripContainer2"
        Me.ToolStripContainer2.Size = New System.Drawing.Size(1000, 700)
        Me.ToolStripContainer2.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tspHelp, Me.tspInfo})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1000, 22)
        '
        'tspHelp
        '
        Me.tspHelp.Name = "tspHelp"
        Me.tspHelp.Spring = True
        Me.tspHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tspInfo
        '
        Me.tspInfo.Name = "tspInfo"
        '
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BackColor = System.Drawing.Color.DarkGray
        Me.pnlMain.Controls.Add(Me.pnlPaper)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1000, 653)
        '
        'pnlPaper
        '
        Me.pnlPaper.BackColor = System.Drawing.Color.White
        Me.pnlPaper.Location = New System.Drawing.Point(0, 0)
        Me.pnlPaper.Name = "pnlPaper"
        Me.pnlPaper.Size = New System.Drawing.Size(794, 561)
        Me.pnlPaper.TabStop = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPrint, Me.btnCancel, Me.ToolStripSeparator1, Me.miOptions, Me.miZoom, Me.txtZoom, Me.miFonts, Me.btnSave, Me.ToolStripSeparator2, Me.btnPagePrev, Me.cbPageNumber, Me.lblPageCount, Me.btnPageNext, Me.miFile})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Stretch = True
        '
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Text = "چاپ"
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "بستن"
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'miOptions: six fixed entries; the stored layouts follow them.
        '
        Me.miOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miMargins, Me.miInitialState, Me.miInitialState2, Me.ToolStripSeparator4, Me.miSampleForm, Me.ToolStripSeparator5})
        Me.miOptions.Name = "miOptions"
        Me.miOptions.Text = "تنظیمات"
        Me.miMargins.Name = "miMargins"
        Me.miMargins.Text = "حاشیه‌ها"
        Me.miInitialState.Name = "miInitialState"
        Me.miInitialState.Text = "حالت اولیه 1"
        Me.miInitialState2.Name = "miInitialState2"
        Me.miInitialState2.Text = "حالت اولیه 2"
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.miSampleForm.Name = "miSampleForm"
        Me.miSampleForm.Text = "انتخاب فاکتور نمونه..."
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.فرمت1ToolStripMenuItem.Name = "فرمت1ToolStripMenuItem"
        Me.فرمت1ToolStripMenuItem.Text = "فرمت 1"
        '
        Me.miZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miZoom30, Me.miZoom50, Me.miZoom75, Me.miZoom100, Me.miZoom150, Me.miZoom200, Me.miFullPage})
        Me.miZoom.Name = "miZoom"
        Me.miZoom.Text = "بزرگنمایی"
        Me.miZoom30.Name = "miZoom30"
        Me.miZoom30.Text = "30%"
        Me.miZoom50.Name = "miZoom50"
        Me.miZoom50.Text = "50%"
        Me.miZoom75.Name = "miZoom75"
        Me.miZoom75.Text = "75%"
        Me.miZoom100.Name = "miZoom100"
        Me.miZoom100.Text = "100%"
        Me.miZoom150.Name = "miZoom150"
        Me.miZoom150.Text = "150%"
        Me.miZoom200.Name = "miZoom200"
        Me.miZoom200.Text = "200%"
        Me.miFullPage.Name = "miFullPage"
        Me.miFullPage.Text = "نمایش كل صفحه"
        Me.txtZoom.Name = "txtZoom"
        Me.txtZoom.Size = New System.Drawing.Size(40, 25)
        Me.txtZoom.ToolTipText = "درصد بزرگنمایی"
        '
        Me.miFonts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFontTitle, Me.miFontLable, Me.miFontValue, Me.miFontVerticalTitle, Me.miFontSellerName, Me.miFontBuyerName, Me.miFontSummaryText, Me.miFontSummaryDigit, Me.miFontPayableText, Me.miFontPayableDigit, Me.miFontPayableAlphabet, Me.miFontDescriptionlbl, Me.miFontDescription, Me.ToolStripSeparator3, Me.miFontDetailTitle, Me.miFontDetailText, Me.miFontDetailDigit})
        Me.miFonts.Name = "miFonts"
        Me.miFonts.Text = "قلم‌ها"
        Me.miFontTitle.Name = "miFontTitle"
        Me.miFontTitle.Text = "عنوان فاکتور"
        Me.miFontLable.Name = "miFontLable"
        Me.miFontLable.Text = "برچسب‌ها"
        Me.miFontValue.Name = "miFontValue"
        Me.miFontValue.Text = "مقادیر"
        Me.miFontVerticalTitle.Name = "miFontVerticalTitle"
        Me.miFontVerticalTitle.Text = "عنوان عمودی"
        Me.miFontSellerName.Name = "miFontSellerName"
        Me.miFontSellerName.Text = "نام فروشنده"
        Me.miFontBuyerName.Name = "miFontBuyerName"
        Me.miFontBuyerName.Text = "نام خریدار"
        Me.miFontSummaryText.Name = "miFontSummaryText"
        Me.miFontSummaryText.Text = "متن جمع‌ها"
        Me.miFontSummaryDigit.Name = "miFontSummaryDigit"
        Me.miFontSummaryDigit.Text = "ارقام جمع‌ها"
        Me.miFontPayableText.Name = "miFontPayableText"
        Me.miFontPayableText.Text = "متن مبلغ قابل پرداخت"
        Me.miFontPayableDigit.Name = "miFontPayableDigit"
        Me.miFontPayableDigit.Text = "رقم مبلغ قابل پرداخت"
        Me.miFontPayableAlphabet.Name = "miFontPayableAlphabet"
        Me.miFontPayableAlphabet.Text = "مبلغ به حروف"
        Me.miFontDescriptionlbl.Name = "miFontDescriptionlbl"
        Me.miFontDescriptionlbl.Text = "برچسب توضیحات"
        Me.miFontDescription.Name = "miFontDescription"
        Me.miFontDescription.Text = "توضیحات"
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.miFontDetailTitle.Name = "miFontDetailTitle"
        Me.miFontDetailTitle.Text = "عنوان ستون‌ها"
        Me.miFontDetailText.Name = "miFontDetailText"
        Me.miFontDetailText.Text = "متن ردیف‌ها"
        Me.miFontDetailDigit.Name = "miFontDetailDigit"
        Me.miFontDetailDigit.Text = "ارقام ردیف‌ها"
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "ذخیره"
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.btnPagePrev.Name = "btnPagePrev"
        Me.btnPagePrev.Text = "قبلی"
        Me.cbPageNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPageNumber.Name = "cbPageNumber"
        Me.cbPageNumber.Size = New System.Drawing.Size(90, 25)
        Me.lblPageCount.Name = "lblPageCount"
        Me.lblPageCount.Text = "از 1"
        Me.btnPageNext.Name = "btnPageNext"
        Me.btnPageNext.Text = "بعدی"
        '
        'miFile: four fixed entries; the saved layout files follow them.
        '
        Me.miFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtFileName, Me.btnSaveFile, Me.btnLoadFile, Me.ToolStripSeparator6})
        Me.miFile.Name = "miFile"
        Me.miFile.Text = "فایل"
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(150, 25)
        Me.txtFileName.ToolTipText = "نام فایل الگوی چاپ"
        Me.btnSaveFile.Name = "btnSaveFile"
        Me.btnSaveFile.Text = "ذخیره در فایل"
        Me.btnLoadFile.Name = "btnLoadFile"
        Me.btnLoadFile.Text = "خواندن از فایل"
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'FactorPrintM
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.ToolStripContainer2)
        Me.KeyPreview = True
        Me.Name = "FactorPrintM"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "چاپ فاکتور"
        Me.ToolStripContainer2.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer2.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer2.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer2.ResumeLayout(False)
        Me.ToolStripContainer2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PrintDocument1 As Drawing.Printing.PrintDocument
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents tspHelp As ToolStripStatusLabel
    Friend WithEvents pnlMain As Panel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnPrint As ToolStripButton
    Friend WithEvents btnCancel As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents miOptions As ToolStripDropDownButton
    Friend WithEvents miMargins As ToolStripMenuItem
    Friend WithEvents miInitialState As ToolStripMenuItem
    Friend WithEvents miZoom As ToolStripDropDownButton
    Friend WithEvents miZoom30 As ToolStripMenuItem
    Friend WithEvents miZoom50 As ToolStripMenuItem
    Friend WithEvents miZoom75 As ToolStripMenuItem
    Friend WithEvents miZoom100 As ToolStripMenuItem
    Friend WithEvents miZoom150 As ToolStripMenuItem
    Friend WithEvents miZoom200 As ToolStripMenuItem
    Friend WithEvents txtZoom As ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents btnSave As ToolStripButton
    Friend WithEvents miFonts As ToolStripDropDownButton
    Friend WithEvents miFontTitle As ToolStripMenuItem
    Friend WithEvents miFontLable As ToolStripMenuItem
    Friend WithEvents miFontValue As ToolStripMenuItem
    Friend WithEvents miFontVerticalTitle As ToolStripMenuItem
    Friend WithEvents miFontSellerName As ToolStripMenuItem
    Friend WithEvents miFontBuyerName As ToolStripMenuItem
    Friend WithEvents miFontSummaryText As ToolStripMenuItem
    Friend WithEvents miFontSummaryDigit As ToolStripMenuItem
    Friend WithEvents miFontPayableText As ToolStripMenuItem
    Friend WithEvents miFontPayableDigit As ToolStripMenuItem
    Friend WithEvents miFontPayableAlphabet As ToolStripMenuItem
    Friend WithEvents miFontDescriptionlbl As ToolStripMenuItem
    Friend WithEvents miFontDescription As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents miFontDetailTitle As ToolStripMenuItem
    Friend WithEvents miFontDetailText As ToolStripMenuItem
    Friend WithEvents miFontDetailDigit As ToolStripMenuItem
    Friend WithEvents btnPagePrev As ToolStripButton
    Friend WithEvents cbPageNumber As ToolStripComboBox
    Friend WithEvents lblPageCount As ToolStripLabel
    Friend WithEvents btnPageNext As ToolStripButton
    Friend WithEvents ToolStripContainer2 As ToolStripContainer
    Friend WithEvents tspInfo As ToolStripStatusLabel
    Friend WithEvents miFullPage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents miInitialState2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents miSampleForm As ToolStripMenuItem
    Friend WithEvents btnSaveFile As ToolStripButton
    Friend WithEvents btnLoadFile As ToolStripButton
    Friend WithEvents miFile As ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents txtFileName As ToolStripTextBox
    Friend WithEvents فرمت1ToolStripMenuItem As ToolStripMenuItem
End Class
