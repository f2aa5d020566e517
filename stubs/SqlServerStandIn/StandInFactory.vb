' SQL Server stand-in for development and tests on Linux/Mono.
' This is NOT part of the production program; production talks to SQL Server
' through System.Data.SqlClient. Here every command is run, as written, on the
' SQLite file named in the connection string (through Mono.Data.Sqlite); only the
' T-SQL table hint with(nolock ...), which SQLite does not parse, is removed first.
'
' Registration, in the application's app.config:
' <system.data><DbProviderFactories>
'   <add name="SQL Server stand-in (SQLite)" invariant="AccWin.SqlServerStandIn" description="SQL Server stand-in on SQLite" type="SqlServerStandIn.StandInFactory, SqlServerStandIn" />
' </DbProviderFactories></system.data>
' <connectionStrings><add name="AccWin" providerName="AccWin.SqlServerStandIn" connectionString="Data Source=factor.db" /></connectionStrings>
'
' Value types: Mono.Data.Sqlite maps a column's declared type to the .NET type,
' so BIT comes back as Boolean, DECIMAL(p,s) as Decimal, DATETIME as DateTime,
' INT as Int32, INTEGER/BIGINT as Int64 and (N)VARCHAR as String; no conversion
' is done here. Several statements separated by ";" run in one ExecuteNonQuery.

Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public NotInheritable Class StandInFactory
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New StandInFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New StandInConnection
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New StandInCommand
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New SqliteParameter
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New StandInDataAdapter
    End Function

End Class

Public NotInheritable Class StandInConnection
    Inherits DbConnection

    Friend ReadOnly Inner As New SqliteConnection

    Public Overrides Property ConnectionString As String
        Get
            Return Inner.ConnectionString
        End Get
        Set(value As String)
            Inner.ConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return Inner.Database
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return Inner.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return Inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return Inner.State
        End Get
    End Property

    Public Overrides Sub Open()
        Inner.Open()
    End Sub

    Public Overrides Sub Close()
        Inner.Close()
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Inner.ChangeDatabase(databaseName)
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return Inner.BeginTransaction(isolationLevel)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Dim cmd As New StandInCommand
        cmd.Connection = Me
        Return cmd
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

Public NotInheritable Class StandInCommand
    Inherits DbCommand

    Private Shared ReadOnly NoLockHint As New Regex("\bwith\s*\(\s*nolock[^)]*\)", RegexOptions.IgnoreCase)

    Private ReadOnly Inner As New SqliteCommand
    Private OuterConnection As DbConnection
    Private Text As String = ""
    Private Visible As Boolean = True

    ' Hands the command to SQLite with the T-SQL table hints removed.
    Private Sub PrepareInner()
        Inner.CommandText = NoLockHint.Replace(Text, "")
    End Sub

    Public Overrides Property CommandText As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = If(value, "")
        End Set
    End Property

    Public Overrides Property CommandTimeout As Integer
        Get
            Return Inner.CommandTimeout
        End Get
        Set(value As Integer)
            Inner.CommandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType
        Get
            Return Inner.CommandType
        End Get
        Set(value As CommandType)
            Inner.CommandType = value
        End Set
    End Property

    Public Overrides Property DesignTimeVisible As Boolean
        Get
            Return Visible
        End Get
        Set(value As Boolean)
            Visible = value
        End Set
    End Property

    Public Overrides Property UpdatedRowSource As UpdateRowSource
        Get
            Return Inner.UpdatedRowSource
        End Get
        Set(value As UpdateRowSource)
            Inner.UpdatedRowSource = value
        End Set
    End Property

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return OuterConnection
        End Get
        Set(value As DbConnection)
            OuterConnection = value
            If TypeOf value Is StandInConnection Then
                Inner.Connection = DirectCast(value, StandInConnection).Inner
            Else
                Inner.Connection = DirectCast(value, SqliteConnection)
            End If
        End Set
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return Inner.Transaction
        End Get
        Set(value As DbTransaction)
            Inner.Transaction = DirectCast(value, SqliteTransaction)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return Inner.Parameters
        End Get
    End Property

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New SqliteParameter
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        PrepareInner()
        Return Inner.ExecuteReader(behavior)
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        PrepareInner()
        Return Inner.ExecuteNonQuery()
    End Function

    Public Overrides Function ExecuteScalar() As Object
        PrepareInner()
        Return Inner.ExecuteScalar()
    End Function

    Public Overrides Sub Prepare()
        PrepareInner()
        Inner.Prepare()
    End Sub

    Public Overrides Sub Cancel()
        Inner.Cancel()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

Public NotInheritable Class StandInDataAdapter
    Inherits DbDataAdapter
End Class
