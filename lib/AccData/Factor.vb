Imports AccWin.AccTools
Imports AccWinData

''' <summary>
''' Reads invoices (AccFactor) and what belongs to them.
''' </summary>
Public Class Factor
    Inherits DataComponent

    ''' <summary>The first invoice of the type, or 0 when there is none.</summary>
    Public Function GetFirstID(Type As AccTypes.FactorType) As Long
        Return Scalar("Select min(ID) from AccFactor with(nolock) where Type=@Type", "@Type", CInt(Type))
    End Function

    ''' <summary>Loads the invoice and its detail rows into ds.</summary>
    Public Sub FindByID(ID As Long, ds As dsFactor)
        SharedData.NewAdapter(SharedData.NewCommand("Select * from AccFactor with(nolock) where ID=@ID", "@ID", ID)).Fill(ds.AccFactor)
        SharedData.NewAdapter(SharedData.NewCommand("Select * from ViwAccFactorDetail with(nolock) where FactorID=@ID", "@ID", ID)).Fill(ds.ViwAccFactorDetail)
    End Sub

    ''' <summary>The ID of the invoice of the type with that number, or -1.</summary>
    Public Function GetIDByNumber(Number As Long, Type As AccTypes.FactorType) As Long
        Dim id = Scalar("Select min(ID) from AccFactor with(nolock) where Number=@Number and Type=@Type", "@Number", Number, "@Type", CInt(Type))
        Return If(id = 0, -1, id)
    End Function

    ''' <summary>Whether the invoice was accepted by the tax system.</summary>
    Public Function TaxSendSuccess(ID As Long) As Boolean
        Return Scalar("Select count(*) from TaxSend with(nolock) where FactorID=@ID and Success=1", "@ID", ID) > 0
    End Function

    ''' <summary>The status text of the invoice's last sending to the tax system, or empty.</summary>
    Public Function GetStatus(ID As Long) As String
        Dim s = ScalarValue("Select Status from TaxSend with(nolock) where FactorID=@ID order by ID desc", "@ID", ID)
        Return If(TypeOf s Is String, s, String.Empty)
    End Function

    Public Function GetNumberByID(ID As Long) As Long
        Return Scalar("Select Number from AccFactor with(nolock) where ID=@ID", "@ID", ID)
    End Function

End Class
