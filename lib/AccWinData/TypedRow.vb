''' <summary>
''' Base of the typed rows. A text column that is NULL reads as empty text, as the designer's
''' typed DataSets do with nullValue "_empty", since the form trims such values before use.
''' </summary>
Public MustInherit Class TypedRow
    Inherits DataRow

    Protected Sub New(Builder As DataRowBuilder)
        MyBase.New(Builder)
    End Sub

    Protected Function Text(Column As String) As String
        If IsNull(Column) Then Return String.Empty
        Return CStr(Me(Column))
    End Function
End Class
