Imports GSM03000Back
Imports GSM03000Common

Public Class GSM03000Tests

    ''' <summary>
    ''' Builds a record for user U1; the active flag defaults to True.
    ''' </summary>
    Private Shared Function Key(pcCompany As String, pcMenu As String, Optional plActive As Boolean = True) As GSM03000DTO
        Return New GSM03000DTO With {.CCOMPANY_ID = pcCompany, .CUSER_ID = "U1", .CMENU_ID = pcMenu, .LACTIVE = plActive}
    End Function

    <Fact>
    Public Sub ApprovalRecordIsAddedReadEditedAndDeleted()
        ' MENU values are given by position: company, menu id and menu name.
        Sql("INSERT INTO MENU VALUES ('REC', 'M1', 'Purchase order')")
        Dim loClient = Client(Of IGSM03000Service)("GSM03000Service")

        ' Saving fills in the menu name from MENU.
        Dim loSaved = loClient.Svc_R_Save(Key("REC", "M1"), eCRUDMode.AddMode)
        Assert.Equal("Purchase order", loSaved.CMENU_NAME)
        Assert.True(loClient.Svc_R_GetRecord(Key("REC", "M1")).LACTIVE)
        ' An edit with the flag cleared comes back inactive.
        Assert.False(loClient.Svc_R_Save(Key("REC", "M1", False), eCRUDMode.EditMode).LACTIVE)
        loClient.Svc_R_Delete(Key("REC", "M1"))
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(Key("REC", "M1"))))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnExistingKeyToAddAndAMissingKeyToEdit()
        Dim loClient = Client(Of IGSM03000Service)("GSM03000Service")
        loClient.Svc_R_Save(Key("DUP", "M1"), eCRUDMode.AddMode)

        ' Adding a key that is already stored faults.
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(Key("DUP", "M1"), eCRUDMode.AddMode)))
        ' Editing a key that was never stored faults.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(Key("DUP", "M2"), eCRUDMode.EditMode)))
    End Sub

    <Fact>
    Public Sub ListsAreReadForTheCompanyAndUserOfTheContext()
        ' U3 belongs to another company and must be left out of the user list.
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('LST', 'U1', 'Ann'), ('LST', 'U2', 'Bob'), ('OTHER', 'U3', 'Cid')")
        Sql("INSERT INTO MENU VALUES ('LST', 'M1', 'Orders'), ('LST', 'M2', 'Invoices')")
        ' Values by position are company, user, menu and active flag. U1 approves M1 only.
        Sql("INSERT INTO USER_MENU_APPROVAL VALUES ('LST', 'U1', 'M1', 1), ('LST', 'U2', 'M2', 1)")

        Dim loUsers = Stream(Of IGSM03000StreamingService, GSM03000CommonDTO)("GSM03000StreamingService", Function(c) c.getUserList(), "CCOMPANY_ID", "LST")
        Assert.Equal({"Ann", "Bob"}, loUsers.Select(Function(r) r.CUSER_NAME))
        Dim loApprovals = Stream(Of IGSM03000StreamingService, GSM03000CommonDTO)("GSM03000StreamingService", Function(c) c.getUserMenuApprovalList(),
                                                                                  "CCOMPANY_ID", "LST", "CUSER_ID", "U1")
        Assert.Equal({"Orders"}, loApprovals.Select(Function(r) r.CMENU_NAME))
        Dim loMenus = Stream(Of IGSM03000StreamingService, ComboBoxDTO)("GSM03000StreamingService", Function(c) c.GetCmbMenuList(),
                                                                        "CCOMPANY_ID", "LST", "CUSER_ID", "U1")
        ' The menu pick-list for U1 shows only menus U1 has no approval for, so M2 is listed.
        Assert.Equal({"M2"}, loMenus.Select(Function(r) r.CCODE))
    End Sub

    <Fact>
    Public Sub ALongListComesBackWholeAcrossSeveralChunks()
        ' 300 users with long names make the list too long for a single chunk. The three-digit ids
        ' keep text order equal to number order.
        For lnUser = 1 To 300
            Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('BIG', @CUSER_ID, 'A user with a name long enough to fill the chunks')", New With {.CUSER_ID = $"U{lnUser:000}"})
        Next
        Dim loUsers = Stream(Of IGSM03000StreamingService, GSM03000CommonDTO)("GSM03000StreamingService", Function(c) c.getUserList(), "CCOMPANY_ID", "BIG")
        Assert.Equal(300, loUsers.Count)
        ' All rows arrive, and in order: the last is U300.
        Assert.Equal("U300", loUsers.Last().CUSER_ID)
    End Sub

End Class
