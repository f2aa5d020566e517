Imports AccWin.AccTools

''' <summary>
''' Base of the data classes: each call opens its own connection through SharedData and closes
''' it again, so there is nothing to release on Dispose.
''' </summary>
Public MustInherit Class DataComponent
    Implements IDisposable

    ''' <summary>The single number a query gives, 0 for no row or NULL.</summary>
    Protected Function Scalar(Sql As String, ParamArray NamesAndValues() As Object) As Long
        Dim v = ScalarValue(Sql, NamesAndValues)
        Return If(v Is Nothing OrElse IsDBNull(v), 0, CLng(v))
    End Function

    ''' <summary>The first value a query gives, Nothing for no row.</summary>
    Protected Function ScalarValue(Sql As String, ParamArray NamesAndValues() As Object) As Object
        Using cmd = SharedData.NewCommand(Sql, NamesAndValues)
            cmd.Connection.Open()
            Try
                Return cmd.ExecuteScalar()
            Finally
                cmd.Connection.Close()
            End Try
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
