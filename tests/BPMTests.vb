Imports BPM00100Back
Imports BPM00100Common
Imports BPM00200Back
Imports BPM00200Common
Imports BPM00300Back
Imports BPM00300Common
Imports BPM00500Back
Imports BPM00500Common

Public Class BPMTests

    ''' <summary>Adds poRecord, reads it, edits it to poEdited and deletes it (then it is not found): the rows stored after the add and the edit.</summary>
    Private Shared Function Maintain(Of T)(poClient As R_BackEnd.R_IServicebase(Of T), poRecord As T, poEdited As T) As T()
        Dim loAdded = poClient.Svc_R_Save(poRecord, eCRUDMode.AddMode)
        poClient.Svc_R_GetRecord(poRecord)
        Dim loEdited = poClient.Svc_R_Save(poEdited, eCRUDMode.EditMode)
        poClient.Svc_R_Delete(poRecord)
        Assert.Contains("not found", Fault(Sub() poClient.Svc_R_GetRecord(poRecord)))
        Return {loAdded, loEdited}
    End Function

    ''' <summary>The rows of the streaming operation pcCall of the contract TContract (served by its class of the same name less the I).</summary>
    Private Shared Function Rows(Of TContract, TRow)(pcCall As String, ParamArray paContext() As String) As List(Of TRow)
        Return Stream(Of TContract, TRow)(GetType(TContract).Name.Substring(1),
                                          Function(c) CType(GetType(TContract).GetMethod(pcCall).Invoke(c, Nothing), Channels.Message), paContext)
    End Function

    Private Shared Function Prop(pcCompany As String, pcProperty As String, Optional pcName As String = "Tower") As BPM00100DTO
        Return New BPM00100DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcProperty, .CPROPERTY_NAME = pcName}
    End Function

    Private Shared Sub Users(pcCompany As String, ParamArray paUsers() As String)
        For Each lcUser In paUsers
            Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES (@CCOMPANY_ID, @CUSER_ID, @CUSER_NAME)",
                New With {.CCOMPANY_ID = pcCompany, .CUSER_ID = lcUser, .CUSER_NAME = "Name " & lcUser})
        Next
    End Sub

    <Fact>
    Public Sub PropertyIsAddedReadEditedAndDeleted()
        Dim laRows = Maintain(Client(Of IBPM00100Service)("BPM00100Service"), Prop("BPM1", "BPM1P"), Prop("BPM1", "BPM1P", "Plaza"))
        Assert.Equal({"NEW", "Plaza"}, {laRows(0).CSTATUS, laRows(1).CPROPERTY_NAME})
    End Sub

    <Fact>
    Public Sub PropertyIsActivatedAndInactivatedOnlyFromAnotherStatus()
        Dim loClient = Client(Of IBPM00100Service)("BPM00100Service")
        loClient.Svc_R_Save(Prop("BPM2", "BPM2P"), eCRUDMode.AddMode)

        loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "ACTIVE")
        Assert.Equal("ACTIVE", loClient.Svc_R_GetRecord(Prop("BPM2", "BPM2P")).CSTATUS)
        Assert.Contains("cannot be made ACTIVE", Fault(Sub() loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "ACTIVE")))
        loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "INACTIVE")
        Assert.Equal("INACTIVE", loClient.Svc_R_GetRecord(Prop("BPM2", "BPM2P")).CSTATUS)
        Assert.Contains("cannot be made CLOSED", Fault(Sub() loClient.ActiveInactive(Prop("BPM2", "BPM2P"), "CLOSED")))
    End Sub

    <Fact>
    Public Sub PropertyListLanguagesAndActivityCheck()
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME, CSTATUS) VALUES ('BPM3', 'BPM3A', 'A', 'NEW'), " &
            "('BPM3', 'BPM3B', 'B', 'ACTIVE'), ('BPM3', 'BPM3C', 'C', 'INACTIVE'), ('BPM3', 'BPM3D', 'D', 'ACTIVE')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BPM3', 'BPM3U', 'BPM3A'), ('BPM3', 'BPM3U', 'BPM3B'), ('BPM3', 'BPM3U', 'BPM3C')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('B3', 'LANGUAGE', 'EN', 'English'), ('B3', 'LANGUAGE', 'ID', 'Indonesian')")
        Sql("INSERT INTO ACTIVITY_APPROVAL (CCOMPANY_ID, CAPPROVAL_CODE, LACTIVE) VALUES ('BPM3', 'ACTIVE', 1), ('BPM3', 'INACTIVE', 0)")
        Dim List = Function(pcCall As String, paContext As String()) Rows(Of IBPM00100StreamingService, BPM00100StreamDTO)(pcCall, paContext)

        Assert.Equal({"BPM3B", "BPM3C"}, List("GET_PROPERTY_LIST", {"CUSER_ID", "BPM3U", "LACTIVE", "True", "LINACTIVE", "True"}).Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"BPM3A"}, List("GET_PROPERTY_LIST", {"CUSER_ID", "BPM3U", "CPROPERTY_ID", "BPM3A", "LNEW", "True"}).Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"English", "Indonesian"}, List("GetCmbLanguage", {"CLANG_ID", "B3"}).Select(Function(r) r.CNAME))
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

        Assert.Equal("Name BPM4U1", Maintain(loClient, Assignment("BPM4U1"), Assignment("BPM4U1"))(1).CUSER_NAME)
        loClient.Svc_R_Save(Assignment("BPM4U1"), eCRUDMode.AddMode)
        Assert.Equal({"BPM4U1"}, List("GetList_BPM_PROPERTY_USER").Select(Function(r) r.CUSER_ID))
        Assert.Equal({"BPM4U2", "BPM4U3"}, List("GetCmbUser").Select(Function(r) r.CUSER_ID))
        Assert.Equal(3, List("GetAllUserforLinQ").Where(Function(r) r.CCOMPANY_ID = "BPM4").Count())

        loClient.activityApprovalLog(Assignment("BPM4U1"))
        Assert.Equal("ACTIVE", DbHelper.Query(Of BPM00101DTO)("SELECT CACTION FROM ACTIVITY_APPROVAL_LOG WHERE CCOMPANY_ID = 'BPM4' AND CUSER_ID = 'BPM4U1'", Nothing).Single().CACTION)
    End Sub

End Class
