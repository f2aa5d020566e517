Imports System.Configuration
Imports System.Data.Common
Imports AccWinData

''' <summary>
''' Data and settings shared by the whole program. The database is reached through the
''' provider and connection string named "AccWin" in the application's config file.
''' </summary>
Public Class SharedData

    Public Shared AppConfig As New AccConfigurationValues
    Private Shared _daSmallLists As DbDataAdapter
    Private Shared Accounts As dsAccounts

    Private Shared ReadOnly Property Setting As ConnectionStringSettings
        Get
            Return ConfigurationManager.ConnectionStrings("AccWin")
        End Get
    End Property

    Public Shared Function NewConnection() As DbConnection
        Dim cn = DbProviderFactories.GetFactory(Setting.ProviderName).CreateConnection()
        cn.ConnectionString = Setting.ConnectionString
        Return cn
    End Function

    ''' <summary>
    ''' A command on a new connection, with parameters given as name and value pairs:
    ''' NewCommand("... where ID=@ID", "@ID", 5).
    ''' </summary>
    Public Shared Function NewCommand(Sql As String, ParamArray NamesAndValues() As Object) As DbCommand
        Dim cmd = NewConnection().CreateCommand()
        cmd.CommandText = Sql
        For i = 0 To NamesAndValues.Length - 2 Step 2
            Dim p = cmd.CreateParameter()
            p.ParameterName = NamesAndValues(i)
            p.Value = If(NamesAndValues(i + 1), DBNull.Value)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Public Shared Function NewAdapter(Command As DbCommand) As DbDataAdapter
        Dim da = DbProviderFactories.GetFactory(Setting.ProviderName).CreateDataAdapter()
        da.SelectCommand = Command
        Return da
    End Function

    ''' <summary>
    ''' The shared adapter of SmallLists. Callers may swap its query for one fill and put it back.
    ''' </summary>
    Public Shared ReadOnly Property daSmallLists As DbDataAdapter
        Get
            If _daSmallLists Is Nothing Then _daSmallLists = NewAdapter(NewCommand("Select * from SmallLists with(nolock)"))
            Return _daSmallLists
        End Get
    End Property

    ''' <summary>
    ''' The account at the four levels given, from a copy of the accounts read on first use;
    ''' with Refresh, an account missing from the copy reads them again. Nothing when there is
    ''' none, unless ThrowIfMissing.
    ''' </summary>
    Public Shared Function FindAccListRow(TotalID As Integer, ControlID As Integer, DetailID1 As Integer, DetailID2 As Integer, Refresh As Boolean, ThrowIfMissing As Boolean) As dsAccounts.AccListRow
        Dim row = FindAccount(TotalID, ControlID, DetailID1, DetailID2, Accounts Is Nothing)
        If row Is Nothing AndAlso Refresh Then row = FindAccount(TotalID, ControlID, DetailID1, DetailID2, True)
        If row Is Nothing AndAlso ThrowIfMissing Then Throw New KeyNotFoundException(String.Format("حساب {0}-{1}-{2}-{3} یافت نشد.", TotalID, ControlID, DetailID1, DetailID2))
        Return row
    End Function

    Private Shared Function FindAccount(TotalID As Integer, ControlID As Integer, DetailID1 As Integer, DetailID2 As Integer, Read As Boolean) As dsAccounts.AccListRow
        If Read Then
            Dim ds As New dsAccounts
            NewAdapter(NewCommand("Select * from AccList with(nolock)")).Fill(ds.AccList)
            NewAdapter(NewCommand("Select * from WarehouseInfo with(nolock)")).Fill(ds.WarehouseInfo)
            Accounts = ds
        End If
        Return Accounts.AccList.FirstOrDefault(Function(r) r.TotalID = TotalID AndAlso r.ControlID = ControlID AndAlso r.DetailID1 = DetailID1 AndAlso r.DetailID2 = DetailID2)
    End Function

End Class
