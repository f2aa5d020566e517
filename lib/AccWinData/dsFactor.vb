' Hand-written typed DataSets: only the tables, columns and members that the print form and the data layer use.

''' <summary>
''' Invoices (AccFactor) and their detail rows as the view ViwAccFactorDetail computes them.
''' </summary>
Partial Public Class dsFactor
    Inherits DataSet

    ''' <summary>
    ''' The constructor registers the invoice-to-detail relation under this name, and
    ''' GetViwAccFactorDetailRows looks it up again by the same name; since both read this one
    ''' constant, renaming it keeps them in step.
    ''' </summary>
    Friend Const DetailRelation As String = "FK_AccFactor_ViwAccFactorDetail"
    ''' <summary>
    ''' Field initializers run before the constructor body, so both tables exist when New adds them
    ''' to Tables; ReadOnly keeps these fields pointing at the same tables the collection holds.
    ''' </summary>
    Public ReadOnly AccFactor As New AccFactorDataTable
    Public ReadOnly ViwAccFactorDetail As New ViwAccFactorDetailDataTable

    Public Sub New()
        DataSetName = "dsFactor"
        Tables.Add(AccFactor)
        Tables.Add(ViwAccFactorDetail)
        ' Links AccFactor.ID to ViwAccFactorDetail.FactorID, which are both Integer, as a
        ' DataRelation needs matching types. The final False skips the foreign-key constraint, so
        ' detail rows load even when their invoice row is absent or comes later. Nothing cascades
        ' either: changing or deleting an AccFactor ID leaves its detail rows holding the old
        ' FactorID.
        Relations.Add(DetailRelation, AccFactor.Columns("ID"), ViwAccFactorDetail.Columns("FactorID"), False)
    End Sub

    ''' <summary>
    ''' Typed table for invoice headers; each column that an AccFactorRow property names is added
    ''' here, and a property whose string differs from these names fails only when it runs.
    ''' </summary>
    Public Class AccFactorDataTable
        Inherits TypedTable(Of AccFactorRow)

        Public Sub New()
            TableName = "AccFactor"
            ' ID here is Integer, unlike the Long ID of SmallLists, and it must stay the same type
            ' as FactorID in the detail table, or the relation added in dsFactor.New is refused.
            Columns.Add("ID", GetType(Integer))
            Columns.Add("Number", GetType(Long))
            Columns.Add("UserNumber", GetType(Long))
            Columns.Add("Type", GetType(Integer))
            ' Date has no null test on the row, so an invoice must carry a date before _Date is
            ' read, because the CType cast throws on DBNull.
            Columns.Add("Date", GetType(Date))
            Columns.Add("PersonTotalID", GetType(Integer))
            Columns.Add("PersonControlID", GetType(Integer))
            Columns.Add("PersonDetailID1", GetType(Integer))
            Columns.Add("PersonDetailID2", GetType(Integer))
            Columns.Add("PersonName", GetType(String))
            Columns.Add("PersonAddress", GetType(String))
            Columns.Add("PersonFinancialCode", GetType(String))
            Columns.Add("PersonTel", GetType(String))
            Columns.Add("PersonFax", GetType(String))
            Columns.Add("PersonEmail", GetType(String))
            Columns.Add("PersonWeb", GetType(String))
            Columns.Add("PersonShenase", GetType(String))
            Columns.Add("PersonCodePosti", GetType(String))
            Columns.Add("Description", GetType(String))
            ' Discont, Avarez and Haml each have an amount column followed by a Boolean IsPercent
            ' column; the table stores both as given and computes nothing from them, so the
            ' reading code decides how the flag applies to the amount.
            Columns.Add("Discont", GetType(Decimal))
            Columns.Add("DiscontIsPercent", GetType(Boolean))
            Columns.Add("Avarez", GetType(Decimal))
            Columns.Add("AvarezIsPercent", GetType(Boolean))
            Columns.Add("Haml", GetType(Decimal))
            Columns.Add("HamlIsPercent", GetType(Boolean))
            Columns.Add("PrePayment", GetType(Decimal))
            ' PayType is a Boolean column, so besides DBNull it can hold only two values.
            Columns.Add("PayType", GetType(Boolean))
            Columns.Add("PayTime", GetType(Integer))
            Columns.Add("BuyerCredit", GetType(Decimal))
            Columns.Add("FromWarehouse", GetType(Boolean))
            Columns.Add("WarehouseID", GetType(Integer))
            Columns.Add("OrderID", GetType(Integer))
            Columns.Add("TaxIns", GetType(Integer))
            Columns.Add("TaxUID", GetType(String))
            Columns.Add("IrID", GetType(Integer))
            Columns.Add("Taxid", GetType(String))
            Columns.Add("Irtaxid", GetType(String))
            ' DefaultValue starts BackColor and ForeColor at 0 on every new row, so their Integer
            ' getters can be read even when the code filling the row never sets them; the other
            ' value columns start as DBNull.
            Columns.Add("BackColor", GetType(Integer)).DefaultValue = 0
            Columns.Add("ForeColor", GetType(Integer)).DefaultValue = 0
            ' With ID as the primary key the table refuses a null or duplicate ID, Rows.Find works
            ' by ID, and ID is the parent side of the detail relation.
            PrimaryKey = New DataColumn() {Columns("ID")}
        End Sub

        ''' <summary>
        ''' DataTable calls this whenever it makes a row, so each row in this table is an
        ''' AccFactorRow and the typed properties below can be reached by a cast.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(Builder As DataRowBuilder) As DataRow
            Return New AccFactorRow(Builder)
        End Function
    End Class

    ''' <summary>
    ''' Typed view of one invoice header row. Value-typed getters cast with CType, which throws
    ''' InvalidCastException on DBNull, so a column that may be empty should be tested with its
    ''' IsXxxNull function first; only some columns have one.
    ''' </summary>
    Public Class AccFactorRow
        Inherits TypedRow

        Friend Sub New(Builder As DataRowBuilder)
            MyBase.New(Builder)
        End Sub

        Public Property ID As Integer
            Get
                Return CType(Me("ID"), Integer)
            End Get
            Set(Value As Integer)
                ' A new ID does not carry the detail rows along, because the relation has no
                ' constraint; their FactorID keeps the old value, and GetViwAccFactorDetailRows no
                ' longer finds them.
                Me("ID") = Value
            End Set
        End Property

        Public Property Number As Long
            Get
                Return CType(Me("Number"), Long)
            End Get
            Set(Value As Long)
                Me("Number") = Value
            End Set
        End Property

        Public Property UserNumber As Long
            Get
                Return CType(Me("UserNumber"), Long)
            End Get
            Set(Value As Long)
                Me("UserNumber") = Value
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

        ''' <summary>
        ''' The bracketed property _Date reads and writes the column named Date, so code that binds
        ''' by column name uses Date and code that uses the typed row uses _Date.
        ''' </summary>
        Public Property [_Date] As Date
            Get
                Return CType(Me("Date"), Date)
            End Get
            Set(Value As Date)
                Me("Date") = Value
            End Set
        End Property

        Public Property PersonTotalID As Integer
            Get
                Return CType(Me("PersonTotalID"), Integer)
            End Get
            Set(Value As Integer)
                Me("PersonTotalID") = Value
            End Set
        End Property

        Public Property PersonControlID As Integer
            Get
                Return CType(Me("PersonControlID"), Integer)
            End Get
            Set(Value As Integer)
                Me("PersonControlID") = Value
            End Set
        End Property

        Public Property PersonDetailID1 As Integer
            Get
                Return CType(Me("PersonDetailID1"), Integer)
            End Get
            Set(Value As Integer)
                Me("PersonDetailID1") = Value
            End Set
        End Property

        Public Property PersonDetailID2 As Integer
            Get
                Return CType(Me("PersonDetailID2"), Integer)
            End Get
            Set(Value As Integer)
                Me("PersonDetailID2") = Value
            End Set
        End Property

        Public Property PersonName As String
            Get
                ' String getters go through Text rather than CType. Among the string columns, only
                ' PersonName, TaxUID, Taxid and Irtaxid have a null test.
                Return Text("PersonName")
            End Get
            Set(Value As String)
                Me("PersonName") = Value
            End Set
        End Property

        Public Property PersonAddress As String
            Get
                Return Text("PersonAddress")
            End Get
            Set(Value As String)
                Me("PersonAddress") = Value
            End Set
        End Property

        Public Property PersonFinancialCode As String
            Get
                Return Text("PersonFinancialCode")
            End Get
            Set(Value As String)
                Me("PersonFinancialCode") = Value
            End Set
        End Property

        Public Property PersonTel As String
            Get
                Return Text("PersonTel")
            End Get
            Set(Value As String)
                Me("PersonTel") = Value
            End Set
        End Property

        Public Property PersonFax As String
            Get
                Return Text("PersonFax")
            End Get
            Set(Value As String)
                Me("PersonFax") = Value
            End Set
        End Property

        Public Property PersonEmail As String
            Get
                Return Text("PersonEmail")
            End Get
            Set(Value As String)
                Me("PersonEmail") = Value
            End Set
        End Property

        Public Property PersonWeb As String
            Get
                Return Text("PersonWeb")
            End Get
            Set(Value As String)
                Me("PersonWeb") = Value
            End Set
        End Property

        Public Property PersonShenase As String
            Get
                Return Text("PersonShenase")
            End Get
            Set(Value As String)
                Me("PersonShenase") = Value
            End Set
        End Property

        Public Property PersonCodePosti As String
            Get
                Return Text("PersonCodePosti")
            End Get
            Set(Value As String)
                Me("PersonCodePosti") = Value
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

        Public Property Discont As Decimal
            Get
                Return CType(Me("Discont"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Discont") = Value
            End Set
        End Property

        Public Property DiscontIsPercent As Boolean
            Get
                Return CType(Me("DiscontIsPercent"), Boolean)
            End Get
            Set(Value As Boolean)
                Me("DiscontIsPercent") = Value
            End Set
        End Property

        Public Property Avarez As Decimal
            Get
                Return CType(Me("Avarez"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Avarez") = Value
            End Set
        End Property

        ''' <summary>
        ''' Among the Boolean columns, AvarezIsPercent, HamlIsPercent and FromWarehouse have null
        ''' tests, while DiscontIsPercent and PayType have none.
        ''' </summary>
        Public Property AvarezIsPercent As Boolean
            Get
                Return CType(Me("AvarezIsPercent"), Boolean)
            End Get
            Set(Value As Boolean)
                Me("AvarezIsPercent") = Value
            End Set
        End Property

        Public Property Haml As Decimal
            Get
                Return CType(Me("Haml"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Haml") = Value
            End Set
        End Property

        Public Property HamlIsPercent As Boolean
            Get
                Return CType(Me("HamlIsPercent"), Boolean)
            End Get
            Set(Value As Boolean)
                Me("HamlIsPercent") = Value
            End Set
        End Property

        ''' <summary>
        ''' PrePayment can be empty, and IsPrePaymentNull tells a missing amount from a stored 0
        ''' before this getter is read.
        ''' </summary>
        Public Property PrePayment As Decimal
            Get
                Return CType(Me("PrePayment"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("PrePayment") = Value
            End Set
        End Property

        Public Property PayType As Boolean
            Get
                Return CType(Me("PayType"), Boolean)
            End Get
            Set(Value As Boolean)
                Me("PayType") = Value
            End Set
        End Property

        Public Property PayTime As Integer
            Get
                ' PayTime is Integer, so IsPayTimeNull should come first on any invoice that may
                ' lack it.
                Return CType(Me("PayTime"), Integer)
            End Get
            Set(Value As Integer)
                Me("PayTime") = Value
            End Set
        End Property

        Public Property BuyerCredit As Decimal
            Get
                Return CType(Me("BuyerCredit"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("BuyerCredit") = Value
            End Set
        End Property

        Public Property FromWarehouse As Boolean
            Get
                Return CType(Me("FromWarehouse"), Boolean)
            End Get
            Set(Value As Boolean)
                Me("FromWarehouse") = Value
            End Set
        End Property

        Public Property WarehouseID As Integer
            Get
                ' WarehouseID and OrderID have no null test of their own, and their getters throw
                ' on DBNull like the other value-typed ones.
                Return CType(Me("WarehouseID"), Integer)
            End Get
            Set(Value As Integer)
                Me("WarehouseID") = Value
            End Set
        End Property

        Public Property OrderID As Integer
            Get
                Return CType(Me("OrderID"), Integer)
            End Get
            Set(Value As Integer)
                Me("OrderID") = Value
            End Set
        End Property

        Public Property TaxIns As Integer
            Get
                ' TaxIns has no null test, while the tax columns TaxUID, IrID, Taxid and Irtaxid
                ' each have one.
                Return CType(Me("TaxIns"), Integer)
            End Get
            Set(Value As Integer)
                Me("TaxIns") = Value
            End Set
        End Property

        Public Property TaxUID As String
            Get
                Return Text("TaxUID")
            End Get
            Set(Value As String)
                Me("TaxUID") = Value
            End Set
        End Property

        Public Property IrID As Integer
            Get
                Return CType(Me("IrID"), Integer)
            End Get
            Set(Value As Integer)
                Me("IrID") = Value
            End Set
        End Property

        Public Property Taxid As String
            Get
                Return Text("Taxid")
            End Get
            Set(Value As String)
                Me("Taxid") = Value
            End Set
        End Property

        Public Property Irtaxid As String
            Get
                Return Text("Irtaxid")
            End Get
            Set(Value As String)
                Me("Irtaxid") = Value
            End Set
        End Property

        Public Property BackColor As Integer
            Get
                ' Reads 0 on a row created here, because of the table's DefaultValue, but a DBNull
                ' that was loaded into the column still throws here.
                Return CType(Me("BackColor"), Integer)
            End Get
            Set(Value As Integer)
                Me("BackColor") = Value
            End Set
        End Property

        Public Property ForeColor As Integer
            Get
                Return CType(Me("ForeColor"), Integer)
            End Get
            Set(Value As Integer)
                Me("ForeColor") = Value
            End Set
        End Property

        Public Function IsTypeNull() As Boolean
            ' Uses IsNull on the column name so that callers can check for DBNull before reading
            ' Type, whose CType getter would throw; the column has no default, so a row where Type
            ' was never set also returns True.
            Return IsNull("Type")
        End Function

        Public Function IsPersonNameNull() As Boolean
            ' Tells a DBNull PersonName from a stored one, whatever Text returns for it.
            Return IsNull("PersonName")
        End Function

        Public Function IsAvarezIsPercentNull() As Boolean
            Return IsNull("AvarezIsPercent")
        End Function

        Public Function IsHamlIsPercentNull() As Boolean
            Return IsNull("HamlIsPercent")
        End Function

        Public Function IsPrePaymentNull() As Boolean
            ' True means no prepayment was stored, which is different from a stored amount of 0.
            Return IsNull("PrePayment")
        End Function

        Public Function IsPayTimeNull() As Boolean
            Return IsNull("PayTime")
        End Function

        Public Function IsFromWarehouseNull() As Boolean
            Return IsNull("FromWarehouse")
        End Function

        Public Function IsTaxUIDNull() As Boolean
            Return IsNull("TaxUID")
        End Function

        Public Function IsIrIDNull() As Boolean
            ' IrID is Integer, so this test must come before the IrID getter on any row that may
            ' lack it.
            Return IsNull("IrID")
        End Function

        Public Function IsTaxidNull() As Boolean
            Return IsNull("Taxid")
        End Function

        Public Function IsIrtaxidNull() As Boolean
            Return IsNull("Irtaxid")
        End Function

        ''' <summary>
        ''' Looks the relation up on this row's table by DetailRelation and returns the detail rows
        ''' whose FactorID equals this ID, or an empty array when none match. The relation exists
        ''' only on the AccFactor table inside a dsFactor, so the row must belong to one. Example:
        ''' an invoice with ID 7 returns the ViwAccFactorDetail rows whose FactorID is 7.
        ''' </summary>
        Public Function GetViwAccFactorDetailRows() As ViwAccFactorDetailRow()
            Return CType(GetChildRows(Table.ChildRelations(DetailRelation)), ViwAccFactorDetailRow())
        End Function
    End Class

    ''' <summary>
    ''' Typed table for the invoice detail rows. It holds only what is loaded into it and computes
    ''' none of its Decimal columns, so totals such as TotalPrice and GrandTotal are only as current
    ''' as the last load.
    ''' </summary>
    Public Class ViwAccFactorDetailDataTable
        Inherits TypedTable(Of ViwAccFactorDetailRow)

        Public Sub New()
            TableName = "ViwAccFactorDetail"
            Columns.Add("ID", GetType(Integer))
            ' FactorID is the child side of the relation to AccFactor.ID, and with no constraint a
            ' value that matches no invoice is still accepted.
            Columns.Add("FactorID", GetType(Integer))
            Columns.Add("OrderTotalID", GetType(Integer))
            Columns.Add("OrderControlID", GetType(Integer))
            Columns.Add("OrderDetailID1", GetType(Integer))
            Columns.Add("OrderDetailID2", GetType(Integer))
            Columns.Add("OrderCode", GetType(String))
            Columns.Add("OrderTitle", GetType(String))
            Columns.Add("UnitName", GetType(String))
            Columns.Add("Unit2Name", GetType(String))
            ' Quantities, prices and the dimension columns are all Decimal, so they keep exact
            ' decimal fractions without floating-point rounding.
            Columns.Add("Request", GetType(Decimal))
            Columns.Add("Value2", GetType(Decimal))
            Columns.Add("NetPrice", GetType(Decimal))
            Columns.Add("Discont", GetType(Decimal))
            Columns.Add("Maliat", GetType(Decimal))
            Columns.Add("Avarez", GetType(Decimal))
            Columns.Add("Haml", GetType(Decimal))
            Columns.Add("Width", GetType(Decimal))
            ' Lenght and Heigh are the column names as spelled, and the row properties and
            ' anything bound by name must use the same spelling.
            Columns.Add("Lenght", GetType(Decimal))
            Columns.Add("Heigh", GetType(Decimal))
            Columns.Add("ZowjKol", GetType(Decimal))
            Columns.Add("ZowjInUnit", GetType(Decimal))
            ' TotalPrice, DiscontTotal, MaliatAvarez, GrandTotal and SumInFactor are stored
            ' exactly as loaded; changing a price or quantity column in this table does not update
            ' them.
            Columns.Add("TotalPrice", GetType(Decimal))
            Columns.Add("DiscontTotal", GetType(Decimal))
            Columns.Add("MaliatAvarez", GetType(Decimal))
            Columns.Add("GrandTotal", GetType(Decimal))
            Columns.Add("SumInFactor", GetType(Decimal))
            ' ID keys the detail rows apart from FactorID, so detail rows of different invoices
            ' must still have distinct IDs when they are loaded into the same dsFactor.
            PrimaryKey = New DataColumn() {Columns("ID")}
        End Sub

        Protected Overrides Function NewRowFromBuilder(Builder As DataRowBuilder) As DataRow
            ' DataTable calls this for each row it makes, so every row in this table is a
            ' ViwAccFactorDetailRow.
            Return New ViwAccFactorDetailRow(Builder)
        End Function
    End Class

    ''' <summary>
    ''' Typed view of one detail row. As in AccFactorRow, value-typed getters throw on DBNull, and
    ''' the IsXxxNull functions at the end show which columns can be tested first.
    ''' </summary>
    Public Class ViwAccFactorDetailRow
        Inherits TypedRow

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

        Public Property FactorID As Integer
            Get
                Return CType(Me("FactorID"), Integer)
            End Get
            Set(Value As Integer)
                ' Setting FactorID moves this row under another invoice for
                ' GetViwAccFactorDetailRows, with no check that such an invoice exists.
                Me("FactorID") = Value
            End Set
        End Property

        Public Property OrderTotalID As Integer
            Get
                Return CType(Me("OrderTotalID"), Integer)
            End Get
            Set(Value As Integer)
                Me("OrderTotalID") = Value
            End Set
        End Property

        Public Property OrderControlID As Integer
            Get
                Return CType(Me("OrderControlID"), Integer)
            End Get
            Set(Value As Integer)
                Me("OrderControlID") = Value
            End Set
        End Property

        Public Property OrderDetailID1 As Integer
            Get
                Return CType(Me("OrderDetailID1"), Integer)
            End Get
            Set(Value As Integer)
                Me("OrderDetailID1") = Value
            End Set
        End Property

        Public Property OrderDetailID2 As Integer
            Get
                Return CType(Me("OrderDetailID2"), Integer)
            End Get
            Set(Value As Integer)
                Me("OrderDetailID2") = Value
            End Set
        End Property

        Public Property OrderCode As String
            Get
                Return Text("OrderCode")
            End Get
            Set(Value As String)
                Me("OrderCode") = Value
            End Set
        End Property

        Public Property OrderTitle As String
            Get
                Return Text("OrderTitle")
            End Get
            Set(Value As String)
                Me("OrderTitle") = Value
            End Set
        End Property

        Public Property UnitName As String
            Get
                Return Text("UnitName")
            End Get
            Set(Value As String)
                Me("UnitName") = Value
            End Set
        End Property

        Public Property Unit2Name As String
            Get
                Return Text("Unit2Name")
            End Get
            Set(Value As String)
                Me("Unit2Name") = Value
            End Set
        End Property

        Public Property Request As Decimal
            Get
                ' Request, NetPrice, Haml and the five total columns have no null test, so their
                ' getters throw if the loaded value is DBNull.
                Return CType(Me("Request"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Request") = Value
            End Set
        End Property

        Public Property Value2 As Decimal
            Get
                ' Value2 and Unit2Name may be empty, and IsValue2Null and IsUnit2NameNull let a
                ' caller skip both on rows that lack them.
                Return CType(Me("Value2"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Value2") = Value
            End Set
        End Property

        Public Property NetPrice As Decimal
            Get
                Return CType(Me("NetPrice"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("NetPrice") = Value
            End Set
        End Property

        Public Property Discont As Decimal
            Get
                Return CType(Me("Discont"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Discont") = Value
            End Set
        End Property

        Public Property Maliat As Decimal
            Get
                Return CType(Me("Maliat"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Maliat") = Value
            End Set
        End Property

        Public Property Avarez As Decimal
            Get
                Return CType(Me("Avarez"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Avarez") = Value
            End Set
        End Property

        Public Property Haml As Decimal
            Get
                Return CType(Me("Haml"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Haml") = Value
            End Set
        End Property

        Public Property Width As Decimal
            Get
                ' Width, Lenght, Heigh, ZowjKol and ZowjInUnit each have a null test, so rows
                ' without these values can be handled before the getters are read.
                Return CType(Me("Width"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Width") = Value
            End Set
        End Property

        Public Property Lenght As Decimal
            Get
                Return CType(Me("Lenght"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Lenght") = Value
            End Set
        End Property

        Public Property Heigh As Decimal
            Get
                Return CType(Me("Heigh"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("Heigh") = Value
            End Set
        End Property

        Public Property ZowjKol As Decimal
            Get
                Return CType(Me("ZowjKol"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("ZowjKol") = Value
            End Set
        End Property

        Public Property ZowjInUnit As Decimal
            Get
                Return CType(Me("ZowjInUnit"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("ZowjInUnit") = Value
            End Set
        End Property

        Public Property TotalPrice As Decimal
            Get
                Return CType(Me("TotalPrice"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("TotalPrice") = Value
            End Set
        End Property

        Public Property DiscontTotal As Decimal
            Get
                Return CType(Me("DiscontTotal"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("DiscontTotal") = Value
            End Set
        End Property

        Public Property MaliatAvarez As Decimal
            Get
                Return CType(Me("MaliatAvarez"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("MaliatAvarez") = Value
            End Set
        End Property

        Public Property GrandTotal As Decimal
            Get
                Return CType(Me("GrandTotal"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("GrandTotal") = Value
            End Set
        End Property

        Public Property SumInFactor As Decimal
            Get
                Return CType(Me("SumInFactor"), Decimal)
            End Get
            Set(Value As Decimal)
                Me("SumInFactor") = Value
            End Set
        End Property

        Public Function IsOrderCodeNull() As Boolean
            ' Checks the column for DBNull by name; for the Decimal columns below, such a test
            ' must come before the getter, which would throw InvalidCastException on an empty
            ' value.
            Return IsNull("OrderCode")
        End Function

        Public Function IsUnitNameNull() As Boolean
            Return IsNull("UnitName")
        End Function

        Public Function IsUnit2NameNull() As Boolean
            Return IsNull("Unit2Name")
        End Function

        Public Function IsValue2Null() As Boolean
            Return IsNull("Value2")
        End Function

        Public Function IsDiscontNull() As Boolean
            ' This Discont is the detail row's own column, separate from the Discont on AccFactor,
            ' and the test looks only at the detail value.
            Return IsNull("Discont")
        End Function

        Public Function IsMaliatNull() As Boolean
            Return IsNull("Maliat")
        End Function

        Public Function IsAvarezNull() As Boolean
            Return IsNull("Avarez")
        End Function

        Public Function IsWidthNull() As Boolean
            Return IsNull("Width")
        End Function

        Public Function IsLenghtNull() As Boolean
            Return IsNull("Lenght")
        End Function

        Public Function IsHeighNull() As Boolean
            Return IsNull("Heigh")
        End Function

        Public Function IsZowjKolNull() As Boolean
            Return IsNull("ZowjKol")
        End Function

        Public Function IsZowjInUnitNull() As Boolean
            ' This is the last of the null tests; True from any of them means the matching getter
            ' above cannot be read on this row.
            Return IsNull("ZowjInUnit")
        End Function
    End Class

End Class
