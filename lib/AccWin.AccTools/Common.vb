Imports System.IO
Imports AccWinData
Imports AzimiLib

''' <summary>
''' Helpers used all over the program.
''' </summary>
Public Class Common

    ''' <summary>
    ''' Writes the error to AccWinErrors.log beside the program; unless Silent it is also shown.
    ''' </summary>
    Public Shared Sub ReportErrors(ex As Exception, Description As String, Silent As Boolean)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AccWinErrors.log"),
                           String.Format("{0:u} {1}{2}{3}{2}", Date.Now, Description, Environment.NewLine, ex))
        If Not Silent Then AzExceptionShow.Show(ex, "خطا", Description)
    End Sub

    ''' <summary>
    ''' The name of an invoice type, for one invoice (Count 1) or for several.
    ''' </summary>
    Public Shared Function FactorFormName(Type As AccTypes.FactorType, Count As Integer) As String
        Dim name As String
        Select Case Type
            Case AccTypes.FactorType.ProFactor : name = "فاکتور فروش"
            Case AccTypes.FactorType.SellBuyBack : name = "فاکتور سایر فروش‌ها"
            Case AccTypes.FactorType.BackFromSell : name = "برگشت از فروش"
            Case AccTypes.FactorType.PreFactor : name = "پیش فاکتور"
            Case AccTypes.FactorType.ProFactorBuy : name = "فاکتور خرید"
            Case Else : name = "فاکتور"
        End Select
        If Count > 1 Then name = name.Replace("فاکتور", "فاکتورهای")
        Return name
    End Function

    ''' <summary>
    ''' The warehouse information of a goods account, or Nothing.
    ''' </summary>
    Public Shared Function GetWarehouseInfo(Account As dsAccounts.AccListRow) As dsAccounts.WarehouseInfoRow
        Return CType(Account.Table.DataSet, dsAccounts).WarehouseInfo.FindByID(Account.ID)
    End Function

    ''' <summary>
    ''' The last level of an account name whose levels are joined by " - ":
    ''' "Customers - Tehran - Ali Rezaei" gives "Ali Rezaei".
    ''' </summary>
    Public Shared Function GetShortAccountName(Name As String) As String
        Dim pos = Name.LastIndexOf(" - ")
        If pos < 0 Then Return Name
        Return Name.Substring(pos + 3).Trim
    End Function

End Class
