Imports AccessButtonBack

Public Class AccessButtonTests

    <Fact>
    Public Sub ProgramsComeWithTheirButtons()
        Sql("INSERT INTO MENU_PROGRAM (CCOMPANY_ID, CMENU_ID, CPROGRAM_ID, CPROGRAM_NAME, CBUTTON_ACCESS) VALUES " &
            "('ABT1', 'M1', 'P2', 'Report', NULL), ('ABT1', 'M1', 'P1', 'Cards', 'ADD,EDIT')")

        ' The program list is read for every company, so only ABT1's rows are kept; P1 Cards comes
        ' before P2 Report although stored after it.
        Dim loPrograms = Rows(Of IAccessButtonService, ProgramDTO)("AccessButtonService", Function(c) c.getProgramList()).
            Where(Function(r) r.CCOMPANY_ID = "ABT1").ToList()
        ' Report's NULL button access becomes empty text in the interpolation, giving "Report "
        ' with its trailing space.
        Assert.Equal({"Cards ADD,EDIT", "Report "}, loPrograms.Select(Function(r) $"{r.CPROGRAM_NAME} {r.CBUTTON_ACCESS}"))
    End Sub

End Class
