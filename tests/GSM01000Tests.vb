Imports GSM01000Back
Imports GSM01100Common

Public Class GSM01000Tests

    <Fact>
    Public Sub NumberingListsTheCompanysTransactions()
        ' Two numberings for GSM1010 are inserted in reverse code order, plus one for a company
        ' whose id only starts the same.
        Sql("INSERT INTO TRANS_CODE (CCOMPANY_ID, CTRANS_CODE, CTRANS_NAME, CPREFIX, NDIGITS, NLAST_NO) VALUES " &
            "('GSM1010', 'T2', 'Invoice', 'INV', 5, 12), ('GSM1010', 'T1', 'Receipt', 'RCP', 6, 3), ('GSM1010X', 'T3', 'Other', 'X', 4, 0)")
        Dim loRows = Stream(Of IGSM01010StreamingService, GSM01010DocNumGridDTO)("GSM01010StreamingService", Function(c) c.getDataGridTransNum(),
                                                                              "CCOMPANY_ID", "GSM1010")
        ' Rows come back ordered by code, and GSM1010X is left out, so the company match is exact.
        Assert.Equal({"T1 RCP 6 3", "T2 INV 5 12"}, loRows.Select(Function(r) $"{r.CTRANS_CODE} {r.CPREFIX} {r.NDIGITS} {r.NLAST_NO}"))
    End Sub

    <Fact>
    Public Sub ApproversTheirReplacementsUsersAndDepartmentsAreListed()
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('GSM1020', 'U1', 'Ann'), ('GSM1020', 'U2', 'Bob'), ('GSM1020', 'U3', 'Cid')")
        Sql("INSERT INTO DEPARTMENT (CCOMPANY_ID, CDEPT_CODE, CDEPT_NAME) VALUES ('GSM1020', 'D1', 'Finance')")
        ' In D1 for T1, U2 has sequence 1 and U1 has sequence 2. The U3 row belongs to department
        ' D2.
        Sql("INSERT INTO APPROVAL_USER (CCOMPANY_ID, CDEPT_CODE, CTRANS_CODE, CUSER_ID, NSEQUENCE) VALUES " &
            "('GSM1020', 'D1', 'T1', 'U2', 1), ('GSM1020', 'D1', 'T1', 'U1', 2), ('GSM1020', 'D2', 'T1', 'U3', 1)")
        Sql("INSERT INTO APPROVAL_REPLACEMENT (CCOMPANY_ID, CDEPT_CODE, CTRANS_CODE, CUSER_ID, CREPLACEMENT_ID) VALUES ('GSM1020', 'D1', 'T1', 'U1', 'U3')")
        ' Runs a GSM01020 list call with the given context pairs and keeps only the user names.
        Dim Names = Function(poCall As Func(Of IGSM01020StreamingService, Channels.Message), paContext As String())
                        Return Stream(Of IGSM01020StreamingService, GSM01020UserDTO)("GSM01020StreamingService", poCall, paContext).Select(Function(r) r.CUSER_NAME)
                    End Function

        ' Approvers come in sequence order, so U2 precedes U1, and the D2 row is excluded.
        Assert.Equal({"Bob", "Ann"}, Names(Function(c) c.getListAppUser(), {"CCOMPANY_ID", "GSM1020", "CDEPT_CODE", "D1", "CTRANS_CODE", "T1"}))
        ' Only the replacement recorded for U1 in D1 and T1 is listed.
        Assert.Equal({"Cid"}, Names(Function(c) c.getReplacementList(), {"CCOMPANY_ID", "GSM1020", "CDEPT_CODE", "D1", "CTRANS_CODE", "T1", "CUSER_ID", "U1"}))
        ' All users of the company are listed, with no approval filter.
        Assert.Equal({"Ann", "Bob", "Cid"}, Names(Function(c) c.getListUser(), {"CCOMPANY_ID", "GSM1020"}))
        Dim loDepts = Stream(Of IGSM01020StreamingService, GSM01020DeptDTO)("GSM01020StreamingService", Function(c) c.getDepartment(), "CCOMPANY_ID", "GSM1020")
        Assert.Equal({"Finance"}, loDepts.Select(Function(r) r.CDEPT_NAME))
    End Sub

    <Fact>
    Public Sub TransactionParameterIsAddedReadEditedListedAndDeleted()
        ' The numbering row gives the transaction name that the parameter list joins in.
        Sql("INSERT INTO TRANS_CODE (CCOMPANY_ID, CTRANS_CODE, CTRANS_NAME) VALUES ('GSM1030', 'T1', 'Invoice')")
        Dim loClient = Client(Of IGSM01030Service)("GSM01030Service")
        Dim loParam = New GSM01030ParamDTO With {.CCOMPANY_ID = "GSM1030", .CTRANS_CODE = "T1", .CPARAM_ID = "P1", .CPARAM_NAME = "Due days", .CVALUE = "30"}
        loClient.Svc_R_Save(loParam, eCRUDMode.AddMode)
        loParam.CVALUE = "45"
        ' The same DTO, now with value 45, is saved as an edit of the stored parameter.
        loClient.Svc_R_Save(loParam, eCRUDMode.EditMode)
        Assert.Equal("45", loClient.Svc_R_GetRecord(loParam).CVALUE)

        Dim loRows = Stream(Of IGSM01030StreamingService, GSM01030CmbDTO)("GSM01030StreamingService", Function(c) c.getTransParam(), "CCOMPANY_ID", "GSM1030")
        ' Each row carries the joined transaction name along with the parameter id and its stored
        ' value.
        Assert.Equal({"Invoice P1 45"}, loRows.Select(Function(r) $"{r.CTRANS_NAME} {r.CPARAM_ID} {r.CVALUE}"))
        loClient.Svc_R_Delete(loParam)
        ' After the delete, the key no longer reads.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loParam)))
    End Sub

    <Fact>
    Public Sub ModulesTransactionsOfAPropertyAndTheUsersPropertiesAreListed()
        ' Two classes for one language; the module list must keep only the MODULE class.
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('GSM1100L', 'MODULE', 'GL', 'General ledger'), ('GSM1100L', 'GENDER', 'F', 'Female')")
        Sql("INSERT INTO TRANS_CODE (CCOMPANY_ID, CTRANS_CODE, CTRANS_NAME) VALUES ('GSM1100', 'T1', 'Invoice'), ('GSM1100', 'T2', 'Receipt')")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('GSM1100', 'GSM01100P1', 'Tower'), ('GSM1100', 'GSM01100P2', 'Mall')")
        ' Only T2 is linked to property P1.
        Sql("INSERT INTO PROPERTY_TRANS (CCOMPANY_ID, CPROPERTY_ID, CTRANS_CODE) VALUES ('GSM1100', 'GSM01100P1', 'T2')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('GSM1100', 'U1', 'GSM01100P2')")
        Dim Names = Function(poCall As Func(Of IGSM01100StreamingService, Channels.Message), paContext As String())
                        Return Stream(Of IGSM01100StreamingService, GSM01100StreamDTO)("GSM01100StreamingService", poCall, paContext).Select(Function(r) r.CNAME)
                    End Function

        Assert.Equal({"General ledger"}, Names(Function(c) c.GetCmbModule(), {"CLANG_ID", "GSM1100L"}))
        ' Only transactions linked to the property through PROPERTY_TRANS are listed.
        Assert.Equal({"Receipt"}, Names(Function(c) c.GetTransactionList(), {"CPROPERTY_ID", "GSM01100P1"}))
        ' With a user in the context, only that user's properties are listed.
        Assert.Equal({"Mall"}, Names(Function(c) c.GetCmbProperty(), {"CCOMPANY_ID", "GSM1100", "CUSER_ID", "U1"}))
        ' Without a user, every property of the company is listed. P1 comes before P2, which is
        ' not name order.
        Assert.Equal({"Tower", "Mall"}, Names(Function(c) c.GetCmbProperty(), {"CCOMPANY_ID", "GSM1100"}))
    End Sub

End Class
