' Hand-written typed DataSets: only the tables, columns and members that the print form and the data layer use.

''' <summary>
''' Accounts (persons and goods) with the goods' warehouse information.
''' </summary>
Partial Public Class dsAccounts
    Inherits DataSet

    ''' <summary>
    ''' Both tables are built with the DataSet and added in New, so a fresh dsAccounts is empty but
    ''' has its schema; SharedData.FindAccount fills them, and the adapter's default
    ''' MissingSchemaAction.Add adds any columns its Select * returns beyond those declared here.
    ''' </summary>
    Public ReadOnly AccList As New AccListDataTable
    Public ReadOnly WarehouseInfo As New WarehouseInfoDataTable

    Public Sub New()
        DataSetName = "dsAccounts"
        Tables.Add(AccList)
        Tables.Add(WarehouseInfo)
    End Sub

    Public Class AccListDataTable
        Inherits TypedTable(Of AccListRow)

        Public Sub New()
            TableName = "AccList"
            ' The Integer columns are read by the typed getters through CType, so a NULL in any of
            ' them makes its property throw InvalidCastException; only the text columns have the
            ' empty-text fallback.
            Columns.Add("ID", GetType(Integer))
            Columns.Add("TotalID", GetType(Integer))
            Columns.Add("ControlID", GetType(Integer))
            Columns.Add("DetailID1", GetType(Integer))
            Columns.Add("DetailID2", GetType(Integer))
            Columns.Add("Code", GetType(String))
            Columns.Add("Title", GetType(String))
            ' With ID as primary key, FindByID (Rows.Find) can look an account up, and a second
            ' Fill merges rows by ID instead of duplicating them.
            PrimaryKey = New DataColumn() {Columns("ID")}
        End Sub

        ''' <summary>
        ''' DataTable calls this for every row it creates, Fill included, so each row is an
        ''' AccListRow and the casts in TypedTable and in SharedData's lookup hold.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(Builder As DataRowBuilder) As DataRow
            Return New AccListRow(Builder)
        End Function
    End Class

    Public Class AccListRow
        Inherits TypedRow

        ''' <summary>
        ''' Friend, so outside this assembly rows come only from the table's NewRow or Fill, which
        ''' route through NewRowFromBuilder.
        ''' </summary>
        Friend Sub New(Builder As DataRowBuilder)
            MyBase.New(Builder)
        End Sub

        Public Property ID As Integer
            Get
                Return CType(Me("ID"), Integer)
            End Get
            Set(Value As Integer)
                Me("ID") = Value
            End Set
        End Property

        Public Property TotalID As Integer
            Get
                Return CType(Me("TotalID"), Integer)
            End Get
            Set(Value As Integer)
                Me("TotalID") = Value
            End Set
        End Property

        Public Property ControlID As Integer
            Get
                Return CType(Me("ControlID"), Integer)
            End Get
            Set(Value As Integer)
                Me("ControlID") = Value
            End Set
        End Property

        Public Property DetailID1 As Integer
            Get
                Return CType(Me("DetailID1"), Integer)
            End Get
            Set(Value As Integer)
                Me("DetailID1") = Value
            End Set
        End Property

        Public Property DetailID2 As Integer
            Get
                Return CType(Me("DetailID2"), Integer)
            End Get
            Set(Value As Integer)
                Me("DetailID2") = Value
            End Set
        End Property

        Public Property Code As String
            Get
                ' Code and Title go through TypedRow.Text, so a NULL reads as empty text and the
                ' getter cannot tell NULL from an empty value.
                Return Text("Code")
            End Get
            Set(Value As String)
                Me("Code") = Value
            End Set
        End Property

        Public Property Title As String
            Get
                Return Text("Title")
            End Get
            Set(Value As String)
                Me("Title") = Value
            End Set
        End Property
    End Class

    Public Class WarehouseInfoDataTable
        Inherits TypedTable(Of WarehouseInfoRow)

        Public Sub New()
            TableName = "WarehouseInfo"
            ' AccListID is the link to AccList.ID: Common.GetWarehouseInfo finds a goods account's
            ' row with FindByID(Account.ID), and an account with no row here gives Nothing.
            Columns.Add("AccListID", GetType(Integer))
            Columns.Add("IranCode", GetType(String))
            Columns.Add("StandardCode", GetType(String))
            Columns.Add("BarCode", GetType(String))
            Columns.Add("Description", GetType(String))
            ' Keyed by AccListID, so each account has at most one warehouse row; a repeated
            ' AccListID in the query's result makes Fill update the existing row.
            PrimaryKey = New DataColumn() {Columns("AccListID")}
        End Sub

        Protected Overrides Function NewRowFromBuilder(Builder As DataRowBuilder) As DataRow
            Return New WarehouseInfoRow(Builder)
        End Function
    End Class

    Public Class WarehouseInfoRow
        Inherits TypedRow

        Friend Sub New(Builder As DataRowBuilder)
            MyBase.New(Builder)
        End Sub

        Public Property AccListID As Integer
            Get
                Return CType(Me("AccListID"), Integer)
            End Get
            Set(Value As Integer)
                Me("AccListID") = Value
            End Set
        End Property

        Public Property IranCode As String
            Get
                Return Text("IranCode")
            End Get
            Set(Value As String)
                Me("IranCode") = Value
            End Set
        End Property

        Public Property StandardCode As String
            Get
                Return Text("StandardCode")
            End Get
            Set(Value As String)
                Me("StandardCode") = Value
            End Set
        End Property

        Public Property BarCode As String
            Get
                Return Text("BarCode")
            End Get
            Set(Value As String)
                Me("BarCode") = Value
            End Set
        End Property

        Public Property Description As String
            Get
                Return Text("Description")
            End Get
            Set(Value As String)
                Me("Description") = Value
            End Set
        End Property

        ''' <summary>
        ''' The getters turn NULL into empty text, so these checks are the only way to tell a
        ''' missing IranCode, StandardCode, BarCode or Description from an empty one.
        ''' </summary>
        Public Function IsIranCodeNull() As Boolean
            Return IsNull("IranCode")
        End Function

        Public Function IsStandardCodeNull() As Boolean
            Return IsNull("StandardCode")
        End Function

        Public Function IsBarCodeNull() As Boolean
            Return IsNull("BarCode")
        End Function

        Public Function IsDescriptionNull() As Boolean
            Return IsNull("Description")
        End Function
    End Class

End Class
