' Hand-written typed DataSets: only the tables, columns and members that the print form and the data layer use.

''' <summary>
''' Small lists of the program; rows of Type 20 to 29 hold invoice print layouts.
''' </summary>
Partial Public Class dsApplication
    Inherits DataSet

    ''' <summary>
    ''' Typed table of the SmallLists rows; its column names and types must match the string keys
    ''' that the SmallListsRow properties read and write, because a wrong name only fails when that
    ''' property runs.
    ''' </summary>
    Public Class SmallListsDataTable
        Inherits TypedTable(Of SmallListsRow)

        Public Sub New()
            TableName = "SmallLists"
            Columns.Add("ID", GetType(Long))
            Columns.Add("Type", GetType(Integer))
            Columns.Add("Title", GetType(String))
            Columns.Add("Description", GetType(String))
            ' ID as the primary key makes the table reject a null or repeated ID, and it lets
            ' Rows.Find look a row up by it.
            PrimaryKey = New DataColumn() {Columns("ID")}
        End Sub

        ''' <summary>
        ''' DataTable calls this whenever it makes a row, so rows added to or loaded into this table
        ''' are SmallListsRow objects.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(Builder As DataRowBuilder) As DataRow
            Return New SmallListsRow(Builder)
        End Function
    End Class

    Public Class SmallListsRow
        Inherits TypedRow

        Friend Sub New(Builder As DataRowBuilder)
            MyBase.New(Builder)
        End Sub

        Public Property ID As Long
            Get
                ' CType throws InvalidCastException on a DBNull value, so ID and Type must hold
                ' values before these getters are read.
                Return CType(Me("ID"), Long)
            End Get
            Set(Value As Long)
                Me("ID") = Value
            End Set
        End Property

        Public Property Type As Integer
            Get
                Return CType(Me("Type"), Integer)
            End Get
            Set(Value As Integer)
                Me("Type") = Value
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

        Public Property Description As String
            Get
                Return Text("Description")
            End Get
            Set(Value As String)
                Me("Description") = Value
            End Set
        End Property
    End Class

End Class
