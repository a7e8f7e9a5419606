Imports AccessButtonBack

Public Class AccessButtonTests

    <Fact>
    Public Sub ProgramsComeWithTheirButtons()
        Sql("INSERT INTO PROGRAM (CPROGRAM_ID, CPROGRAM_NAME, LADD, LEDIT, LDELETE) VALUES ('ABT01', 'Cards', 1, 1, 0), ('ABT02', 'Report', 0, 0, 0)")

        Dim loPrograms = Rows(Of IAccessButtonService, ProgramDTO)("AccessButtonService", Function(c) c.getProgramList()).
            Where(Function(r) r.CPROGRAM_ID.StartsWith("ABT")).ToList()
        Assert.Equal({"Cards", "Report"}, loPrograms.Select(Function(r) r.CPROGRAM_NAME))
        Assert.Equal({True, True, False}, {loPrograms(0).LADD, loPrograms(0).LEDIT, loPrograms(0).LDELETE})
        Assert.False(loPrograms(1).LADD)
    End Sub

End Class
