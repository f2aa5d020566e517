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
