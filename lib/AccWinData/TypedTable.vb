''' <summary>
''' Base of the typed tables: rows of TRow, reached by index and enumerated as TRow.
''' </summary>
Public MustInherit Class TypedTable(Of TRow As DataRow)
    Inherits TypedTableBase(Of TRow)

    Default Public ReadOnly Property Item(Index As Integer) As TRow
        Get
            Return CType(Rows(Index), TRow)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>The row whose primary key is ID, or Nothing.</summary>
    Public Function FindByID(ID As Object) As TRow
        Return CType(Rows.Find(ID), TRow)
    End Function

    ''' <summary>
    ''' Arrays of rows that the table hands out (Select, GetChildRows) are arrays of TRow.
    ''' </summary>
    Protected Overrides Function GetRowType() As Type
        Return GetType(TRow)
    End Function
End Class
