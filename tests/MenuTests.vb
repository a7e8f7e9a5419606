Imports SAM01100Back
Imports SAM01200Back
Imports TelerikMenuBackCls

''' <summary>UserMenu (SAM01200), MenuProgram (SAM01100) and the menu streams.</summary>
Public Class MenuTests

    ''' <summary>
    ''' Builds a menu-program DTO under menu M1 named Orders. Only the company and program vary, so
    ''' the tests use it both as a record to add and as a key.
    ''' </summary>
    Private Shared Function Program(pcCompany As String, pcProgram As String) As SAM01100MenuProgramDTO
        Return New SAM01100MenuProgramDTO With {.CCOMPANY_ID = pcCompany, .CMENU_ID = "M1", .CPROGRAM_ID = pcProgram, .CPROGRAM_NAME = "Orders"}
    End Function

    <Fact>
    Public Sub UserMenuIsAddedReadEditedAndDeleted()
        ' The MENU row lets the add fill in CMENU_NAME, so the returned record carries "Sales"
        ' although loKey never set it.
        Sql("INSERT INTO MENU (CCOMPANY_ID, CMENU_ID, CMENU_NAME) VALUES ('UMN1', 'M1', 'Sales')")
        Dim loClient = Client(Of IUserMenuService)("UserMenuService")
        Dim loKey = New UserMenuDTO With {.CCOMPANY_ID = "UMN1", .CUSER_ID = "U1", .CMENU_ID = "M1", .LACTIVE = True}

        Assert.Equal("Sales", loClient.Svc_R_Save(loKey, eCRUDMode.AddMode).CMENU_NAME)
        ' A second add of the same key must fault with messages that mention "already exists".
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(loKey, eCRUDMode.AddMode)))
        loKey.LACTIVE = False
        Assert.False(loClient.Svc_R_Save(loKey, eCRUDMode.EditMode).LACTIVE)
        Assert.False(loClient.Svc_R_GetRecord(loKey).LACTIVE)
        loClient.Svc_R_Delete(loKey)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loKey)))
    End Sub

    <Fact>
    Public Sub MenuProgramIsMaintainedWithItsAccessRights()
        Dim loClient = Client(Of IMenuProgramService)("MenuProgramService")
        Dim loEntry = Program("MNP1", "P1")
        loClient.Svc_R_Save(loEntry, eCRUDMode.AddMode)

        loEntry.CPROGRAM_NAME = "Sales orders"
        loEntry.CBUTTON_ACCESS = "ADD,EDIT"
        loEntry.LGENERAL_ACCESS = True
        ' An edit-mode save stores the new name but hands back no button access. Access rights are
        ' expected to be written only by saveButtonAccess and saveGeneralAccess below.
        Assert.Null(loClient.Svc_R_Save(loEntry, eCRUDMode.EditMode).CBUTTON_ACCESS)
        loClient.saveButtonAccess(loEntry)
        loClient.saveGeneralAccess(loEntry)
        Dim loStored = loClient.Svc_R_GetRecord(loEntry)
        ' LGENERAL_ACCESS is compared as text, so a stored True reads "True".
        Assert.Equal({"Sales orders", "ADD,EDIT", "True"}, {loStored.CPROGRAM_NAME, loStored.CBUTTON_ACCESS, loStored.LGENERAL_ACCESS.ToString()})
        loClient.Svc_R_Delete(loEntry)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loEntry)))
    End Sub

    <Fact>
    Public Sub AccessRightsOfAMissingProgramAreRefused()
        Dim loClient = Client(Of IMenuProgramService)("MenuProgramService")
        ' MNP2/P9 was never added, so both access writes must be refused.
        Assert.Contains("not found", Fault(Sub() loClient.saveButtonAccess(Program("MNP2", "P9"))))
        Assert.Contains("not found", Fault(Sub() loClient.saveGeneralAccess(Program("MNP2", "P9"))))
    End Sub

    <Fact>
    Public Sub MenuTreeAndAUsersAccessAreStreamed()
        Sql("INSERT INTO MENU (CCOMPANY_ID, CMENU_ID, CMENU_NAME) VALUES ('MNS1', 'M1', 'Sales'), ('MNS1', 'M2', 'Stock'), ('MNS1', 'M3', 'Help')")
        Sql("INSERT INTO MENU_PROGRAM (CCOMPANY_ID, CMENU_ID, CPROGRAM_ID, CPROGRAM_NAME, CBUTTON_ACCESS, LGENERAL_ACCESS) VALUES " &
            "('MNS1', 'M1', 'P1', 'Orders', 'ADD', 0), ('MNS1', 'M2', 'P2', 'Counts', 'ADD', 0), ('MNS1', 'M3', 'P3', 'About', '', 1)")
        Sql("INSERT INTO USER_MENU (CCOMPANY_ID, CUSER_ID, CMENU_ID, LACTIVE) VALUES ('MNS1', 'U1', 'M1', 1), ('MNS1', 'U1', 'M2', 0)")

        Dim loTree = Stream(Of IMenuStreamingService, MenuDTOnon)("MenuStreamingService", Function(c) c.getMenu(), "CCOMPANY_ID", "MNS1")
        ' The tree holds every program of the company whatever the user menus say, in the order
        ' M1, M2, M3.
        Assert.Equal({"Sales/Orders", "Stock/Counts", "Help/About"}, loTree.Select(Function(r) r.CMENU_NAME & "/" & r.CPROGRAM_NAME))
        Dim loAccess = Stream(Of IMenuStreamingService, MenuDTOnon)("MenuStreamingService", Function(c) c.getMenuAccess(),
                                                                    "CCOMPANY_ID", "MNS1", "CUSER_ID", "U1")
        ' For U1, P1 appears because the M1 user menu is active. P2 is dropped because its user
        ' menu is inactive. P3 appears with no user menu at all because its LGENERAL_ACCESS is 1.
        Assert.Equal({"P1", "P3"}, loAccess.Select(Function(r) r.CPROGRAM_ID))
    End Sub

End Class
