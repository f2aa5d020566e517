' Works out how many printed pages each invoice row needs and rebuilds the page selector to match.
' For each row in FactorRows it makes sure the row is in dsMain, recalculates its details, then
' divides the detail lines by the number of items that fit, using ActiveFactor's layout sizes. One
' extra line is added to that count when ShowAcc holds. Each row's page count and starting page
' offset go into its BackColor and ForeColor, and the running total drives cbPageNumber,
' lblPageCount and the navigation buttons.
Imports System.ComponentModel
Imports AccWin.AccTools
Imports AccWinData.dsFactor
Imports AccWinData
Partial Public Class FactorPrintM
    Inherits AccTools.BaseFormRad
    
#Region "Others"

    Private Sub CalculatePages()
        Dim ShowAcc As Boolean
        ' ShowAcc adds one item slot to every page count below. For eghtesadNovin it comes from
        ' the tax setting; for other formats it depends on the numeric format value.
        Select Case ActiveFactor.PrintFormat
            Case PrintFormats.eghtesadNovin : ShowAcc = SharedData.AppConfig.Factor.UseNewTax
            Case PrintFormats.pajoohesh, 3 : ShowAcc = ActiveFactor.PrintFormat = 3
            Case Else : ShowAcc = ActiveFactor.PrintFormat = 4 Or ActiveFactor.PrintFormat = 6
        End Select
        Dim FirstPageNumber As Integer = 0
        With ActiveFactor
            Using bll As New Factor
                For Each rowItem As AccFactorRow In FactorRows
                    ' A row missing from dsMain is loaded through bll first, so Me.FactorRow is
                    ' set before CalculateDetailRec fills its details.
                    Me.FactorRow = dsMain.AccFactor.FindByID(rowItem.ID)
                    If Me.FactorRow Is Nothing Then
                        bll.FindByID(rowItem.ID, dsMain)
                        Me.FactorRow = dsMain.AccFactor.FindByID(rowItem.ID)
                    End If
                    CalculateDetailRec(Me.FactorRow)
                    Dim detailrows = Me.FactorRow.GetViwAccFactorDetailRows()
                    '--Calculate detail maximum rows
                    Dim firstpagemaxitem As Integer = (CInt(Math.Floor((.DetailLoc.Height - .DetailTitleHeight) / .ItemHeight)))
                    ' When no item fits, a message is shown and the method leaves before the
                    ' selector is touched.
                    If firstpagemaxitem <= 0 Then
                        tspHelp.Text = "وضعیت موجود غیر قابل قبول است. - در این وضعیت، كالاها غیر قابل چاپ هستند."
                        Exit Sub
                    End If
                    ' Example: a height of 300, a title of 20 and an item height of 20 give 14
                    ' items per page, so 10 rows plus the ShowAcc line make ceil(11/14) = 1 page.
                    Dim pagecount As Integer = Math.Ceiling((detailrows.Length + IIf(ShowAcc, 1, 0)) / firstpagemaxitem)
                    If pagecount <= 0 Then pagecount = 1
                    '--first page information
                    Dim firstpageheight As Integer = .Margin.Height - .DetailLoc.Top - 1
                    If SharedData.AppConfig.Factor.ShowSignAllPage Then
                        firstpageheight -= .SellerSignLoc.Height
                    End If
                    Dim firstDetailHeight As Integer = .DetailLoc.Height
                    '--first page
                    If pagecount > 2 Then
                        Dim pageMAxitem As Integer = (CInt(Math.Floor((firstpageheight - .DetailTitleHeight) / .ItemHeight)))
                        If pageMAxitem <= 0 Then
                            pagecount = cbPageNumber.SelectedIndex
                        Else
                            pagecount = Math.Ceiling((detailrows.Length + IIf(ShowAcc, 1, 0)) / pageMAxitem)
                            If detailrows.Length + IIf(ShowAcc, 1, 0) - (pagecount - 1) * pageMAxitem > firstpagemaxitem Then
                                pagecount += 1
                            End If
                        End If
                    End If
                    FactorRow.BackColor = pagecount
                    FactorRow.ForeColor = FirstPageNumber
                    FirstPageNumber += pagecount
                Next
            End Using
        End With
        ' The selector is rebuilt only when the total page count changes; otherwise the current
        ' selection is kept.
        If cbPageNumber.Items.Count <> FirstPageNumber Then
            lblPageCount.Text = String.Format("از {0:d}", FirstPageNumber)
            cbPageNumber.Items.Clear()
            If FirstPageNumber = 1 Then
                cbPageNumber.Enabled = False
                btnPageNext.Enabled = False
                btnPagePrev.Enabled = False
            Else
                cbPageNumber.Enabled = True
                btnPageNext.Enabled = True
                btnPagePrev.Enabled = True
            End If
            For i As Integer = 1 To FirstPageNumber
                cbPageNumber.Items.Add(String.Format("صفحه {0}", i))
            Next
            If cbPageNumber.SelectedIndex <> 0 Then cbPageNumber.SelectedIndex = 0
        End If
    End Sub

#End Region
    
End Class
