Imports System.IO
Imports System.Reflection
Imports AccWin.AccReports
Imports AccWin.AccTools
Imports AccWinData

''' <summary>
''' What the tests share: a fresh database made from the shipped schema through the SQL Server
''' stand-in, sample invoices, the form's private state, and closing the message boxes it opens.
''' </summary>
Public Module TestSupport

    Public Sub FreshDatabase()
        File.Delete("test.db")
        Exec(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql")))
        SharedData.AppConfig = New AccConfigurationValues
    End Sub

    Public Sub Exec(Sql As String, ParamArray NamesAndValues() As Object)
        Using cmd = SharedData.NewCommand(Sql, NamesAndValues)
            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
            cmd.Connection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A sales invoice of its own buyer whose rows each sell 2 x 1000 with 100 discount and 9% + 1% tax.
    ''' </summary>
    Public Sub AddInvoice(ID As Integer, Rows As Integer, Optional Type As Integer = 0)
        Exec("Insert into AccList (ID, TotalID, ControlID, DetailID1, DetailID2, Code, Title) values (@ID, 1, 1, @ID, 0, @Code, @Title)", "@ID", ID, "@Code", "1-" & ID, "@Title", "خریدار " & ID)
        Exec("Insert into AccFactor (ID, Number, Type, Date, PersonTotalID, PersonControlID, PersonDetailID1, PersonDetailID2, Discont) values (@ID, @Number, @Type, @Date, 1, 1, @ID, 0, 50)",
             "@ID", ID, "@Number", 1000 + ID, "@Type", Type, "@Date", #3/24/2024#)
        For i = 1 To Rows
            Exec("Insert into AccFactorDetail (ID, FactorID, OrderTotalID, OrderControlID, OrderDetailID1, OrderDetailID2, Request, NetPrice, Discont, Maliat, Avarez) values (@ID, @FactorID, 2, 1, @Item, 0, 2, 1000, 100, 9, 1)",
                 "@ID", ID * 1000 + i, "@FactorID", ID, "@Item", i)
        Next
        SharedData.FindAccListRow(0, 0, 0, 0, True, False)
    End Sub

    Public Function LoadInvoices(ParamArray IDs() As Integer) As dsFactor.AccFactorRow()
        Dim ds As New dsFactor
        Using f As New AccData.Factor
            For Each id In IDs
                f.FindByID(id, ds)
            Next
        End Using
        Return ds.AccFactor.ToArray()
    End Function

    ''' <summary>
    ''' A private field or property of the form, such as ActiveFactor or FormDefinition.
    ''' </summary>
    Public Function Member(Form As Object, Name As String) As Object
        Dim flags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
        Dim fi = Form.GetType().GetField(Name, flags)
        If fi IsNot Nothing Then Return fi.GetValue(Form)
        Return Form.GetType().GetProperty(Name, flags).GetValue(Form)
    End Function

    Public Sub SetMember(Form As Object, Name As String, Value As Object)
        Dim flags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
        Dim fi = Form.GetType().GetField(Name, flags)
        If fi IsNot Nothing Then fi.SetValue(Form, Value) Else Form.GetType().GetProperty(Name, flags).SetValue(Form, Value)
    End Sub

    ''' <summary>
    ''' Raises a protected event method of a control, as Windows does: Raise(panel, "OnMouseDown", args).
    ''' </summary>
    Public Sub Raise(Control As Control, Method As String, e As EventArgs)
        GetType(Control).GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(Control, {e})
    End Sub

    ''' <summary>
    ''' Opens the dialog and runs Test once it is shown; the dialog is closed after.
    ''' </summary>
    Public Function ShowAndRun(Form As FactorPrintM, Show As Func(Of FactorPrintM, DialogResult), Test As Action(Of FactorPrintM)) As DialogResult
        AddHandler Form.Shown, Sub()
                                   Try
                                       Paint(Form)
                                       Test(Form)
                                   Finally
                                       Form.Close()
                                   End Try
                               End Sub
        Return Show(Form)
    End Function

    ''' <summary>
    ''' Lets the form paint its page, which lays the invoices out on pages.
    ''' </summary>
    Public Sub Paint(Form As FactorPrintM)
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
        Form.Refresh()
    End Sub

    ''' <summary>
    ''' Closes, with OK, every message box or input dialog that opens from now until Stop.
    ''' </summary>
    Public Function CloseBoxes() As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If f.Modal AndAlso Not TypeOf f Is FactorPrintM Then
                                       f.DialogResult = DialogResult.OK
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

End Module
