''' <summary>
''' Rows of SmallLists, such as the stored print layouts.
''' </summary>
Public Class SmallList
    Inherits DataComponent

    ''' <summary>
    ''' Updates the row ID, or adds a row when ID is 0; returns the row's ID.
    ''' </summary>
    Public Function Save(ID As Long, Type As Integer, Title As String, Description As String) As Long
        If ID = 0 Then
            ID = Scalar("Select coalesce(max(ID), 0) + 1 from SmallLists")
            Scalar("Insert into SmallLists (ID, Type, Title, Description) values (@ID, @Type, @Title, @Description)", "@ID", ID, "@Type", Type, "@Title", Title, "@Description", Description)
        Else
            Scalar("Update SmallLists set Description=@Description where ID=@ID", "@ID", ID, "@Description", Description)
        End If
        Return ID
    End Function
End Class
