' Prepares and opens the factor print dialog through two ShowDialog overloads. Both overloads set
' the auto-print flag, reset the page list to one entry, pick DefineTypeAdd from the print series,
' and reload SmallLists rows with Type 20 to 29 into dsDefinition. They then store the factor type
' and define flag and open the form modally. Only the first overload can fall back to the first
' saved factor of the requested type as a sample when no rows are passed. Closing the form clears
' the help text and saves a new configuration object.
Imports AccData
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports AccWin.AccTools
Imports AccWin.AccTools.AccTypes
Imports AccWin.AccTools.Common
Imports AccWin.AccTools.DefinitionTools
Imports AccWin.AccTools.SharedData
Imports AzimiLib
Imports AccWinData

Partial Public Class FactorPrintM
    Inherits AccWin.AccTools.BaseFormRad

    Private WithEvents pnlPaper As Panel

    ''' <summary>
    ''' With no rows and IsDefine true, the first saved factor of Type is loaded into dsMain as a
    ''' sample. With no rows and IsDefine false, it returns Cancel and the form is never shown.
    ''' </summary>
    Overloads Function ShowDialog(
        ByVal FactorsToPrint As AccWinData.dsFactor.AccFactorRow(), ByVal IsDefine As Boolean,
        Optional ByVal Type As FactorType = FactorType.ProFactor, Optional ByVal AutoPrint As Boolean = False,
        Optional ByVal Number As Long = 1) As System.Windows.Forms.DialogResult

        IsAutoPrint = AutoPrint
        cbPageNumber.Items.Clear()
        cbPageNumber.Items.Add("صفحه 1")
        cbPageNumber.SelectedIndex = 0
        ' Constraint checking on dsMain is switched off before FindByID below loads rows into it.
        dsMain.EnforceConstraints = False
        ' Number picks the print series: 2 gives DefineTypeAdd 26, and any other value, including
        ' the default 1, gives 20.
        If Number = 2 Then
            DefineTypeAdd = 26
        Else
            DefineTypeAdd = 20
        End If

        FactorRows = FactorsToPrint
        If FactorRows Is Nothing OrElse FactorRows.Count < 1 Then
            If IsDefine Then
                Dim sID As Long = 0
                Using f = New Factor
                    sID = f.GetFirstID(Type)
                    ' A zero ID means no saved factor of this type. A message is shown only for
                    ' the five listed types, and every type then returns Cancel without opening
                    ' the form.
                    If sID = 0 Then
                        If Type = FactorType.ProFactor Then
                            AzMsgBox.Show("جهت نمایش نمونه فاكتور فروش، از اولین فاكتور موجود استفاده می‌شود." & vbNewLine & "لذا باید حداقل یك «فاكتور» ذخیره كرده باشید. ", "عدم وجود اطلاعات كافی")
                        ElseIf Type = FactorType.SellBuyBack Then
                            AzMsgBox.Show("جهت نمایش نمونه فاكتور فروش، از اولین فاكتور سایر فروش‌ها موجود استفاده می‌شود." & vbNewLine & "لذا باید حداقل یك «فاكتور» ذخیره كرده باشید. ", "عدم وجود اطلاعات كافی")
                        ElseIf Type = FactorType.BackFromSell Then
                            AzMsgBox.Show("جهت نمایش نمونه برگشت از فروش، از اولین برگشت از فروش موجود استفاده می‌شود." & vbNewLine & "لذا باید حداقل یك «برگشت از فروش» ذخیره كرده باشید. ", "عدم وجود اطلاعات كافی")
                        ElseIf Type = FactorType.PreFactor Then
                            AzMsgBox.Show("جهت نمایش نمونه پیش فاكتور، از اولین پیش فاكتور موجود استفاده می‌شود." & vbNewLine & "لذا باید حداقل یك «پیش فاكتور» ذخیره كرده باشید. ", "عدم وجود اطلاعات كافی")
                        ElseIf Type = FactorType.ProFactorBuy Then
                            AzMsgBox.Show("جهت نمایش نمونه پیش فاكتور، از اولین فاكتور خرید موجود استفاده می‌شود." & vbNewLine & "لذا باید حداقل یك «پیش فاكتور» ذخیره كرده باشید. ", "عدم وجود اطلاعات كافی")
                        End If

                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    f.FindByID(sID, dsMain)
                End Using
                ' The detail view is narrowed to the sample factor's lines; for example, sID 15
                ' gives the filter "FactorID=15".
                dsMain.ViwAccFactorDetail.DefaultView.RowFilter = "FactorID=" & sID
                ' The header row is looked up again in the loaded table. If FindByID brought
                ' nothing for that ID, the array is empty and the dialog is cancelled.
                FactorRows = dsMain.AccFactor.Select("ID=" & sID)
                If FactorRows.Count > 0 Then
                    FactorRow = FactorRows(0)
                Else
                    Return System.Windows.Forms.DialogResult.Cancel
                End If

            Else
                Return System.Windows.Forms.DialogResult.Cancel
            End If
        Else
            FactorRow = FactorRows(0)
        End If

        ' The adapter's query is swapped only for this fill, to rows with Type from 20 to 29, so
        ' both DefineTypeAdd values 20 and 26 fall in range. The Finally block restores the
        ' original text even when the fill fails.
        Dim tmpSelectCommand = daSmallLists.SelectCommand.CommandText
        Try
            daSmallLists.SelectCommand.CommandText = "Select * from SmallLists with(nolock) where Type>=20 and Type <30"
            dsDefinition.Clear()
            daSmallLists.Fill(dsDefinition)
        Catch ex As Exception
            AzExceptionShow.Show(ex, "خطا", "امكان خواندن اطلاعات وجود ندارد. با تهیه كننده سیستم تماس بگیرید.")
            ReportErrors(ex, "", True)
        Finally
            daSmallLists.SelectCommand.CommandText = tmpSelectCommand
        End Try

        ' Type and the define flag are stored just before the modal base call, which blocks until
        ' the form closes and returns its result.
        DefineType = Type
        DefineFactor = IsDefine
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' فراخوانی فرم فاکتور با مشخص کردن تمامی فکتورهای مورد نظر
    ''' </summary>
    ''' <param name="FactorsToPrint">مجموع فاکتورهایی که باید چاپ شوند</param>
    ''' <param name="Type">نوع فاکتور</param>
    ''' <param name="AutoPrint">آیا باید با فشار دادن دکمه چاپ )یا چاپگر( در کدهای اجرایی، به صورت خودکار چاپ نمایش داده شود یا نه</param>
    ''' <param name="Number">سری چاپ</param>
    Overloads Function ShowDialog(
        ByVal FactorsToPrint As AccWinData.dsFactor.AccFactorRow(),
        Optional ByVal Type As FactorType = FactorType.ProFactor, Optional ByVal AutoPrint As Boolean = False,
        Optional ByVal Number As Long = 1) As System.Windows.Forms.DialogResult

        ' This overload needs at least one row. Null or empty input returns Cancel before any form
        ' state is touched.
        If FactorsToPrint Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
        If FactorsToPrint.Length < 1 Then Return System.Windows.Forms.DialogResult.Cancel

        dsMain.EnforceConstraints = False
        FactorRows = FactorsToPrint
        FactorRow = FactorRows(0)
        IsAutoPrint = AutoPrint
        cbPageNumber.Items.Clear()
        cbPageNumber.Items.Add("صفحه 1")
        cbPageNumber.SelectedIndex = 0
        If Number = 2 Then
            DefineTypeAdd = 26
        Else
            DefineTypeAdd = 20
        End If

        Dim tmpSelectCommand = daSmallLists.SelectCommand.CommandText
        Try
            daSmallLists.SelectCommand.CommandText = "Select * from SmallLists with(nolock) where Type>=20 and Type <30"
            dsDefinition.Clear()
            daSmallLists.Fill(dsDefinition)
        Catch ex As Exception
            AzExceptionShow.Show(ex, "خطا", "امكان خواندن اطلاعات وجود ندارد. با تهیه كننده سیستم تماس بگیرید.")
            ReportErrors(ex, "", True)
        Finally
            daSmallLists.SelectCommand.CommandText = tmpSelectCommand
        End Try

        DefineType = Type
        ' Unlike the first overload, this one always prints as a real factor, never as a
        ' definition sample.
        DefineFactor = False
        Return Me.ShowDialog()

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Sub SetTexts()
    End Sub

    Private Sub FactorPrintM_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

    ''' <summary>
    ''' زمانی که فرم بسته می شود
    ''' </summary>
    ''' <param name="sender">اشاره گر فرم</param>
    ''' <param name="e"></param>
    Private Sub FactorPrintM_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' On close, the help strip text is cleared and a freshly created AccConfigurationValues is
        ' saved with argument 0.
        tspHelp.Text = String.Empty
        AppConfig = New AccConfigurationValues()
        AppConfig.Save(0)
    End Sub

End Class
