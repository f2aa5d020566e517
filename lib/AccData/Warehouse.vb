''' <summary>
''' Warehouse documents (receipts and issues of goods).
''' </summary>
Public Class Warehouse
    Inherits DataComponent

    Public Function GetNumberWarehouseByID(ID As Long) As Long
        Return Scalar("Select Number from Warehouse with(nolock) where ID=@ID", "@ID", ID)
    End Function

    ''' <summary>The number of the warehouse document made from the invoice, 0 when none.</summary>
    Public Function GetNumberWarehouseByFactorID(FactorID As Long) As Long
        Return Scalar("Select min(Number) from Warehouse with(nolock) where FactorID=@ID", "@ID", FactorID)
    End Function
End Class
