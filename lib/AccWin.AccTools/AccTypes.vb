''' <summary>
''' Kinds of documents of the program.
''' </summary>
Public Class AccTypes

    ''' <summary>
    ''' Invoice types. Below 8 is the sales side, 8 and up the purchase side, where seller and
    ''' buyer swap. A type plus 20 (or 26 for print series 2) is the SmallLists Type of its print
    ''' layouts.
    ''' </summary>
    Public Enum FactorType
        ProFactor = 0
        SellBuyBack = 1
        BackFromSell = 2
        PreFactor = 3
        ProFactorBuy = 8
    End Enum

End Class
