' Scores one questionnaire and prints the INSERT statement for its result table.
' Arguments: the table code, the client info (age|sex|education) and the answer string.
Module Program
    Sub Main(ByVal args As String())
        Dim save As New clsFactorSave
        Console.WriteLine(save.GetTableContentSQLvalue(CInt(args(0)), args(1), args(2)))
    End Sub
End Module
