Imports BPM00100Back
Imports BPM00100Common
Imports BPM00200Back
Imports BPM00200Common
Imports BPM00300Back
Imports BPM00300Common
Imports BPM00500Back
Imports BPM00500Common

''' <summary>
''' Master-data tests for properties, their users, approvers, activity approvals, tenants,
''' documents, discounts and transaction types. Maintain and Rows are shared helpers, and Rows also
''' serves BPITests.
''' </summary>
Public Class BPMTests

    ''' <summary>Adds poRecord, reads it, edits it to poEdited and deletes it (then it is not found): the rows stored after the add and the edit.</summary>
    Private Shared Function Maintain(Of T)(poClient As R_BackEnd.R_IServicebase(Of T), poRecord As T, poEdited As T) As T()
        ' Each step runs in this fixed order against the same key. Delete leaves nothing behind,
        ' so tests can add the same record again right after Maintain returns.
        Dim loAdded = poClient.Svc_R_Save(poRecord, eCRUDMode.AddMode)
        ' The read result is discarded; the call only has to succeed between the add and the edit.
        poClient.Svc_R_GetRecord(poRecord)
        Dim loEdited = poClient.Svc_R_Save(poEdited, eCRUDMode.EditMode)
        poClient.Svc_R_Delete(poRecord)
        Assert.Contains("not found", Fault(Sub() poClient.Svc_R_GetRecord(poRecord)))
        Return {loAdded, loEdited}
    End Function

    ''' <summary>The rows of the streaming operation pcCall of the contract TContract (served by its class of the same name less the I).</summary>
    Friend Shared Function Rows(Of TContract, TRow)(pcCall As String, ParamArray paContext() As String) As List(Of TRow)
        ' The service name is the contract name without its first letter, e.g.
        ' IBPM00100StreamingService gives BPM00100StreamingService. pcCall is found by reflection
        ' and invoked with no arguments, so it must name a parameterless method exactly, since
        ' GetMethod matches case-sensitively.
        Return Stream(Of TContract, TRow)(GetType(TContract).Name.Substring(1),
                                          Function(c) CType(GetType(TContract).GetMethod(pcCall).Invoke(c, Nothing), Channels.Message), paContext)
    End Function

    Private Shared Function Prop(pcCompany As String, pcProperty As String, Optional pcName As String = "Tower") As BPM00100DTO
        Return New BPM00100DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcProperty, .CPROPERTY_NAME = pcName}
    End Function

    ''' <summary>
    ''' Each user is named "Name " plus its id, which is the text the tests expect wherever a user
    ''' name is joined in.
    ''' </summary>
    Private Shared Sub Users(pcCompany As String, ParamArray paUsers() As String)
        For Each lcUser In paUsers
            Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES (@CCOMPANY_ID, @CUSER_ID, @CUSER_NAME)",
                New With {.CCOMPANY_ID = pcCompany, .CUSER_ID = lcUser, .CUSER_NAME = "Name " & lcUser})
        Next
    End Sub

    <Fact>
    Public Sub PropertyIsAddedReadEditedAndDeleted()
        Dim laRows = Maintain(Client(Of IBPM00100Service)("BPM00100Service"), Prop("BPM1", "BPM1P"), Prop("BPM1", "BPM1P", "Plaza"))
        ' The service fills in CSTATUS NEW on a new property.
        Assert.Equal({"NEW", "Plaza"}, {laRows(0).CSTATUS, laRows(1).CPROPERTY_NAME})
    End Sub

    <Fact>
    Public Sub PropertyIsActivatedAndInactivatedOnlyFromAnotherStatus()
        Dim loClient = Client(Of IBPM00100Service)("BPM00100Service")
        loClient.Svc_R_Save(Prop("BPM2", "BPM2P"), eCRUDMode.AddMode)

        ' NEW can become ACTIVE, but ACTIVE cannot be made ACTIVE again.
        loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "ACTIVE")
        Assert.Equal("ACTIVE", loClient.Svc_R_GetRecord(Prop("BPM2", "BPM2P")).CSTATUS)
        Assert.Contains("cannot be made ACTIVE", Fault(Sub() loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "ACTIVE")))
        loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "INACTIVE")
        Assert.Equal("INACTIVE", loClient.Svc_R_GetRecord(Prop("BPM2", "BPM2P")).CSTATUS)
        ' Moving from INACTIVE to CLOSED is refused with the same kind of message.
        Assert.Contains("cannot be made CLOSED", Fault(Sub() loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "CLOSED")))
    End Sub

    <Fact>
    Public Sub PropertyListLanguagesAndActivityCheck()
        ' User BPM3U is linked to A (NEW), B (ACTIVE) and C (INACTIVE), but not to D.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME, CSTATUS) VALUES ('BPM3', 'BPM3A', 'A', 'NEW'), " &
            "('BPM3', 'BPM3B', 'B', 'ACTIVE'), ('BPM3', 'BPM3C', 'C', 'INACTIVE'), ('BPM3', 'BPM3D', 'D', 'ACTIVE')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BPM3', 'BPM3U', 'BPM3A'), ('BPM3', 'BPM3U', 'BPM3B'), ('BPM3', 'BPM3U', 'BPM3C')")
        Sql("INSERT INTO LANGUAGE (CLANG_ID, CLANG_NAME) VALUES ('BPM3EN', 'English'), ('BPM3ID', 'Indonesian')")
        Sql("INSERT INTO ACTIVITY_APPROVAL (CCOMPANY_ID, CAPPROVAL_CODE, LACTIVE) VALUES ('BPM3', 'ACTIVE', 1), ('BPM3', 'INACTIVE', 0)")
        Dim List = Function(pcCall As String, paContext As String()) Rows(Of IBPM00100StreamingService, BPM00100StreamDTO)(pcCall, paContext)

        ' With the active and inactive flags on, B and C are listed. A is NEW and D is not the
        ' user's property.
        Assert.Equal({"BPM3B", "BPM3C"}, List("GET_PROPERTY_LIST", {"CUSER_ID", "BPM3U", "LACTIVE", "True", "LINACTIVE", "True"}).Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"BPM3A"}, List("GET_PROPERTY_LIST", {"CUSER_ID", "BPM3U", "CPROPERTY_ID", "BPM3A", "LNEW", "True"}).Select(Function(r) r.CPROPERTY_ID))
        ' The language table is shared, so only this test's BPM3 languages are compared.
        Assert.Equal({"English", "Indonesian"}, List("GetCmbLanguage", {"CLANG_ID", "BPM3EN"}).Where(Function(r) r.CCODE.StartsWith("BPM3")).Select(Function(r) r.CNAME))
        ' LNEED_APPROVAL follows the LACTIVE value of the approval row whose code matches the
        ' action.
        Assert.True(List("Check_RSP_ACTIVITY_VALIDITY", {"CCOMPANY_ID", "BPM3", "CACTION", "ACTIVE"}).Single().LNEED_APPROVAL)
        Assert.False(List("Check_RSP_ACTIVITY_VALIDITY", {"CCOMPANY_ID", "BPM3", "CACTION", "INACTIVE"}).Single().LNEED_APPROVAL)
    End Sub

    <Fact>
    Public Sub PropertyUsersAreAssignedListedAndLogged()
        Users("BPM4", "BPM4U1", "BPM4U2", "BPM4U3")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BPM4', 'BPM4P', 'Tower')")
        Dim loClient = Client(Of IBPM00100UAService)("BPM00100UAService")
        Dim Assignment = Function(pcUser As String) New BPM00101DTO With {.CCOMPANY_ID = "BPM4", .CPROPERTY_ID = "BPM4P", .CUSER_ID = pcUser, .CACTION = "ACTIVE"}
        Dim List = Function(pcCall As String) Rows(Of IBPM00100StreamingService, BPM00100StreamDTO)(pcCall, "CPROPERTY_ID", "BPM4P")

        ' The edited assignment comes back with the user's name joined from USERS.
        Assert.Equal("Name BPM4U1", Maintain(loClient, Assignment("BPM4U1"), Assignment("BPM4U1"))(1).CUSER_NAME)
        loClient.Svc_R_Save(Assignment("BPM4U1"), eCRUDMode.AddMode)
        Assert.Equal({"BPM4U1"}, List("GetList_BPM_PROPERTY_USER").Select(Function(r) r.CUSER_ID))
        ' The user pick list offers only the company users not yet assigned to BPM4P.
        Assert.Equal({"BPM4U2", "BPM4U3"}, List("GetCmbUser").Select(Function(r) r.CUSER_ID))
        ' This list is not limited to the property, so its rows are counted for company BPM4 only.
        Assert.Equal(3, List("GetAllUserforLinQ").Where(Function(r) r.CCOMPANY_ID = "BPM4").Count())

        loClient.activityApprovalLog(Assignment("BPM4U1"))
        Assert.Equal("ACTIVE", DbHelper.Query(Of BPM00101DTO)("SELECT CACTION FROM ACTIVITY_APPROVAL_LOG WHERE CCOMPANY_ID = 'BPM4' AND CUSER_ID = 'BPM4U1'", Nothing).Single().CACTION)
    End Sub

    <Fact>
    Public Sub ApproversAreMaintainedAndUserDetailsRead()
        Users("BPM5", "BPM5U1")
        Dim loClient = Client(Of IBPM00110Service)("BPM00110Service")
        Dim Approver = Function(pnSequence As Integer) New BPM00110DTO With {.CCOMPANY_ID = "BPM5", .CAPPROVAL_CODE = "ACTIVE", .CUSER_ID = "BPM5U1", .NSEQUENCE = pnSequence}

        Dim laRows = Maintain(loClient, Approver(1), Approver(2))
        Assert.Equal({"Name BPM5U1", "2"}, {laRows(0).CUSER_NAME, laRows(1).NSEQUENCE.ToString()})
        ' Sequence 0 still finds the user; only company and user id are used by this lookup.
        Assert.Equal("Name BPM5U1", loClient.getUserDetailById(Approver(0)).CUSER_NAME)
        Assert.Contains("not found", Fault(Sub() loClient.getUserDetailById(New BPM00110DTO With {.CCOMPANY_ID = "BPM5", .CUSER_ID = "NOBODY"})))
    End Sub

    <Fact>
    Public Sub ActivityApprovalsAreMaintainedAndListed()
        Dim Approval = Function(pcCode As String, plActive As Boolean) New BPM00500DTO With {.CCOMPANY_ID = "BPM6", .CAPPROVAL_CODE = pcCode, .CAPPROVAL_NAME = "Activate", .LACTIVE = plActive}
        Dim loClient = Client(Of IBPM00500Service)("BPM00500Service")
        ' Maintain deletes X, so only the two approvals added next remain for the lists.
        Assert.False(Maintain(loClient, Approval("X", True), Approval("X", False))(1).LACTIVE)
        loClient.Svc_R_Save(Approval("ACTIVE", True), eCRUDMode.AddMode)
        loClient.Svc_R_Save(Approval("INACTIVE", False), eCRUDMode.AddMode)
        Users("BPM6", "BPM6U1", "BPM6U2", "BPM6U3")
        ' BPM6U3 is given sequence 1 and BPM6U1 sequence 2, while BPM6U2 gets no sequence.
        Sql("INSERT INTO ACTIVITY_APPROVAL_USER (CCOMPANY_ID, CAPPROVAL_CODE, CUSER_ID, NSEQUENCE) VALUES ('BPM6', 'ACTIVE', 'BPM6U3', 1), ('BPM6', 'ACTIVE', 'BPM6U1', 2)")
        Dim List = Function(pcCall As String) Rows(Of IBPM00500StreamingService, BPM00500StreamDTO)(pcCall, "CCOMPANY_ID", "BPM6", "CAPPROVAL_CODE", "ACTIVE")

        Assert.Equal({"ACTIVE", "INACTIVE"}, List("GetActivityApprovalList").Select(Function(r) r.CAPPROVAL_CODE))
        ' Only approvals with LACTIVE set appear in the pick list.
        Assert.Equal({"ACTIVE"}, List("GetCmbApprovalList").Select(Function(r) r.CAPPROVAL_CODE))
        Assert.Equal({"BPM6U1", "BPM6U2", "BPM6U3"}, List("GetCmbUserList").Select(Function(r) r.CUSER_ID))
        ' Approval users come in sequence order, so U3 precedes U1.
        Assert.Equal({"Name BPM6U3", "Name BPM6U1"}, List("GetActivityApprovalUserList").Select(Function(r) r.CUSER_NAME))
        ' Only users not yet assigned to ACTIVE are offered for assignment.
        Assert.Equal({"BPM6U2"}, List("GetMultipleAssignmentList").Select(Function(r) r.CUSER_ID))
    End Sub

    <Fact>
    Public Sub TenantsAreMaintainedAndListed()
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BPM7', 'BPM7P', 'Tower'), ('BPM7', 'BPM7Q', 'Plaza'), ('BPM7X', 'BPM7X', 'Other')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BPM7', 'BPM7U', 'BPM7Q')")
        Sql("INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME) VALUES ('BPM7', 'BPM7P', 'B', 'F', 'U1', 'Unit one')")
        ' T1 also lives in BPM7Q and, under another company, in BPM7X. The company filter decides
        ' which of these rows count.
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES ('BPM7', 'BPM7Q', 'T1', 'Ann', 'B', 'F', 'U9'), ('BPM7X', 'BPM7X', 'T1', 'Ann', 'B', 'F', 'U1')")
        Sql("INSERT INTO TENANT_DOCUMENT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CDOC_NO, CDOC_NAME) VALUES ('BPM7', 'BPM7P', 'T1', 'D1', 'Lease')")
        Dim Tenant = Function(pcName As String) New BPM00200DTO With {.CCOMPANY_ID = "BPM7", .CPROPERTY_ID = "BPM7P", .CTENANT_ID = "T1", .CTENANT_NAME = pcName,
                                                                        .CBUILDING_ID = "B", .CFLOOR_ID = "F", .CUNIT_ID = "U1"}
        Dim loClient = Client(Of IBPM00200Service)("BPM00200Service")
        Assert.Equal("Bob", Maintain(loClient, Tenant("Ann"), Tenant("Bob"))(1).CTENANT_NAME)
        ' T1 is added again in BPM7P, unit U1, after Maintain deleted it.
        loClient.Svc_R_Save(Tenant("Ann"), eCRUDMode.AddMode)
        Dim List = Function(pcCall As String) Rows(Of IBPM00200StreamingService, BPM00200StreamDTO)(pcCall, "CPROPERTY_ID", "BPM7P", "CTENANT_ID", "T1",
                                                                                                       "CCOMPANY_ID", "BPM7", "CUSER_ID", "BPM7U")

        Assert.Equal({"Unit one"}, List("GetTenantList").Select(Function(r) r.CUNIT_NAME))
        ' The tenant's properties within BPM7 are Tower and Plaza. BPM7X belongs to another
        ' company and is left out.
        Assert.Equal({"Tower", "Plaza"}, List("GetTenantPropertyList").Select(Function(r) r.CPROPERTY_NAME))
        Assert.Equal({"Lease"}, List("GetTenantDocList").Select(Function(r) r.CDOC_NAME))
        Assert.Equal({"BPM7Q"}, List("GetCmbProperty").Select(Function(r) r.CPROPERTY_ID))
        ' Without a user, the property pick list returns both of company BPM7's properties instead
        ' of only the user's BPM7Q.
        Assert.Equal(2, Rows(Of IBPM00200StreamingService, BPM00200StreamDTO)("GetCmbProperty", "CCOMPANY_ID", "BPM7").Count)
    End Sub

    <Fact>
    Public Sub TenantDocumentIsMaintained()
        Dim Document = Function(pcName As String) New BPM00201DTO With {.CCOMPANY_ID = "BPM8", .CPROPERTY_ID = "BPM8P", .CTENANT_ID = "T1", .CDOC_NO = "D1", .CDOC_NAME = pcName}
        Assert.Equal("Permit", Maintain(Client(Of IBPM00201Service)("BPM00201Service"), Document("Lease"), Document("Permit"))(1).CDOC_NAME)
    End Sub

    <Fact>
    Public Sub TenantDiscountsAreMaintainedAndListed()
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME, LACTIVE) VALUES ('BPM9', 'BPM9P', 'CAR', 'Car', 1), " &
            "('BPM9', 'BPM9P', 'BIKE', 'Bike', 1), ('BPM9', 'BPM9P', 'BUS', 'Bus', 0)")
        Dim Discount = Function(pcUnit As String, pcType As String, pnDiscount As Decimal) New BPM00202DTO With {.CCOMPANY_ID = "BPM9", .CPROPERTY_ID = "BPM9P",
            .CTENANT_ID = "T1", .CUNIT_ID = pcUnit, .CVEHICLE_TYPE = pcType, .CUNIT_TYPE = "SHOP", .NDISCOUNT = pnDiscount}
        Dim loClient = Client(Of IBPM00202Service)("BPM00202Service")
        Dim laRows = Maintain(loClient, Discount("U1", "CAR", 10), Discount("U1", "CAR", 12.5D))
        ' The vehicle type name is joined in. The invariant culture keeps the decimal rendered as
        ' 12.5 under any locale.
        Assert.Equal({"Car", "12.5"}, {laRows(0).CVEHICLE_TYPE_NAME, laRows(1).NDISCOUNT.ToString(Globalization.CultureInfo.InvariantCulture)})
        loClient.Svc_R_Save(Discount("U1", "CAR", 10), eCRUDMode.AddMode)
        loClient.Svc_R_Save(Discount("U2", "BIKE", 5), eCRUDMode.AddMode)

        ' BUS is inactive, so only BIKE and CAR are offered, in code order.
        Assert.Equal({"BIKE", "CAR"}, Rows(Of IBPM00200StreamingService, ComboboxDTO)("getCmbVehicleType", "CPROPERTY_ID", "BPM9P").Select(Function(r) r.CCODE))
        Dim List = Function(pcUnit As String) Rows(Of IBPM00200StreamingService, BPM00200StreamDTO)("getTenantDiscountList", "CPROPERTY_ID", "BPM9P", "CTENANT_ID", "T1", "CUNIT_ID", pcUnit)
        ' An empty unit returns all of the tenant's discounts: Car (U1), then Bike (U2).
        Assert.Equal({"Car", "Bike"}, List("").Select(Function(r) r.CVEHICLE_TYPE_NAME))
        Assert.Equal({5D}, List("U2").Select(Function(r) r.NDISCOUNT))
    End Sub

    <Fact>
    Public Sub TransactionTypesAreMaintainedAndListed()
        Dim Transaction = Function(pcCode As String, pcName As String) New BPM00300DTO With {.CCOMPANY_ID = "BPM10", .CTRANSACTION_CODE = pcCode, .CTRANSACTION_NAME = pcName, .LACTIVE = True}
        Dim loClient = Client(Of IBPM00300Service)("BPM00300Service")
        Assert.Equal("Renovation", Maintain(loClient, Transaction("T1", "Repair"), Transaction("T1", "Renovation"))(1).CTRANSACTION_NAME)
        loClient.Svc_R_Save(Transaction("T2", "Move in"), eCRUDMode.AddMode)
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BPM10', 'BPM10P', 'Tower')")

        ' Maintain deleted T1, so only T2 is left in the list.
        Assert.Equal({"Move in"}, Rows(Of IBPM00300StreamingService, BPM00300StreamDTO)("GetTransactionList", "CCOMPANY_ID", "BPM10").Select(Function(r) r.CTRANSACTION_NAME))
        Assert.Equal({"Tower"}, Rows(Of IBPM00300StreamingService, BPM00300StreamDTO)("GetCmbProperty", "CCOMPANY_ID", "BPM10").Select(Function(r) r.CPROPERTY_NAME))
    End Sub

End Class
