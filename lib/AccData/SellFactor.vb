''' <summary>
''' Sales documents such as orders; they are invoices of their own type (GetNumberByID).
''' </summary>
Public Class SellFactor
    Inherits Factor
End Class
