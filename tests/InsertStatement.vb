' Checks an INSERT statement built by clsFactorSave: the whole text, and one value per column.
Public Module InsertStatement
    Public Function ColumnCount(ByVal sql As String) As Integer
        Dim columns As String = sql.Substring(sql.IndexOf("] (") + 3)
        Return columns.Substring(0, columns.IndexOf(")")).Split(","c).Length
    End Function

    ' Commas inside quoted texts do not separate values.
    Public Function ValueCount(ByVal sql As String) As Integer
        Dim values As String = sql.Substring(sql.IndexOf("(", sql.IndexOf("VALUES")) + 1)
        Dim count As Integer = 1
        Dim quoted As Boolean = False
        For Each c As Char In values.Substring(0, values.LastIndexOf(")"))
            If c = "'"c Then quoted = Not quoted
            If c = ","c AndAlso Not quoted Then count += 1
        Next
        Return count
    End Function

    Public Sub AssertInsert(ByVal expected As String, ByVal actual As String)
        Assert.Equal(expected, actual)
        Assert.Equal(ColumnCount(actual), ValueCount(actual))
    End Sub
End Module
