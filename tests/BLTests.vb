Imports BLT00100Back
Imports BLT00100Common

''' <summary>BLT00100 living permits and the BLR00100 report of the people they cover.</summary>
Public Class BLTests

    ''' <summary>
    ''' Service names handed to Stream as the first argument, one for the permit streaming contract
    ''' and one for the report streaming contract.
    ''' </summary>
    Private Const BLT As String = "BLT00100StreamingService", BLR As String = "BLR00100StreamingService"

    ''' <summary>
    ''' The birth date is pnAge years and one more day before today, so the person has already
    ''' turned pnAge: Member("Ann", …, 30) is reported with IAGE 30 in the report test below.
    ''' </summary>
    Private Shared Function Member(pcName As String, pcGender As String, pcNationality As String, pnAge As Integer) As BLT00100CommonDTO
        Return New BLT00100CommonDTO With {.CMEMBER_NAME = pcName, .CGENDER = pcGender, .CNATIONALITY = pcNationality,
            .CBIRTH_DATE = Date.Today.AddYears(-pnAge).AddDays(-1).ToString("yyyyMMdd")}
    End Function

    ''' <summary>Saves a new permit of unit U1 / tenant T1 in building pcBuilding with the members given.</summary>
    Private Shared Function Permit(pcProperty As String, pcRefNo As String, pcBuilding As String, ParamArray paMembers() As BLT00100CommonDTO) As BLT00100DTO
        ' Floor F1, unit U1 and tenant T1 are fixed, so tests tell permits apart only by property,
        ' reference number and building. Later reads and confirmations send just CPROPERTY_ID and
        ' CREF_NO. With no members passed, the ParamArray is empty and the permit is saved with an
        ' empty member list. The returned DTO is what the service sent back, including the status
        ' and tenant name it filled in.
        Return Client(Of IBLT00100Service)("BLT00100Service").Svc_R_Save(New BLT00100DTO With {.CPROPERTY_ID = pcProperty, .CREF_NO = pcRefNo,
            .CBUILDING_ID = pcBuilding, .CFLOOR_ID = "F1", .CUNIT_ID = "U1", .CTENANT_ID = "T1", .CTRANS_TYPE = "NEW", .MEMBERS = paMembers.ToList()}, eCRUDMode.AddMode)
    End Function

    <Fact>
    Public Sub PermitIsSavedWithItsMembersReadAndEdited()
        ' Seeding tenant T1 as Ann in property BLTP1 is what lets the saved permit come back with
        ' CTENANT_NAME "Ann".
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME) VALUES ('BLT1', 'BLTP1', 'T1', 'Ann')")
        Dim loClient = Client(Of IBLT00100Service)("BLT00100Service")

        Dim loSaved = Permit("BLTP1", "R1", "B1", Member("Ann", "F", "ID", 30), Member("Bob", "M", "ID", 5))
        ' A newly added permit starts in the open status, which the confirm and move-out steps of
        ' the next test depend on.
        Assert.Equal(BLT00100CLS.STATUS_OPEN, loSaved.CTRANS_STATUS)
        Assert.Equal("Ann", loSaved.CTENANT_NAME)
        Assert.Equal({"Ann", "Bob"}, loSaved.MEMBERS.Select(Function(m) m.CMEMBER_NAME))

        ' The permit returned by the add is edited and saved in EditMode: the type changes to EXT
        ' and Ann, the first member, is removed.
        loSaved.CTRANS_TYPE = "EXT"
        loSaved.MEMBERS.RemoveAt(0)
        loClient.Svc_R_Save(loSaved, eCRUDMode.EditMode)
        Dim loRead = loClient.Svc_R_GetRecord(New BLT00100DTO With {.CPROPERTY_ID = "BLTP1", .CREF_NO = "R1"})
        Assert.Equal("EXT", loRead.CTRANS_TYPE)
        ' The member grid is streamed with alternating key/value context pairs naming property,
        ' unit, tenant and reference. Only Bob is left, so an edit replaces the stored member list
        ' rather than adding to it.
        Dim loMembers = Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getGridLivingPermitMemberList(),
            "CPROPERTY_ID", "BLTP1", "CUNIT_ID", "U1", "CTENANT_ID", "T1", "CREF_NO", "R1")
        Assert.Equal({"Bob"}, loMembers.Select(Function(m) m.CMEMBER_NAME))
    End Sub

    <Fact>
    Public Sub AnOpenPermitIsConfirmedThenMovedOutAndNoStepIsSkippedOrRepeated()
        Dim loClient = Client(Of IBLT00100Service)("BLT00100Service")
        ' A permit with no members is enough for the status steps.
        Dim loPermit = Permit("BLTP2", "R1", "B1")

        ' Moving out needs a confirmed permit, so trying it on an open one fails. Fault yields the
        ' failure's message text, which the assertion matches.
        Assert.Contains("confirmed permit can be moved out", Fault(Sub() loClient.doMoveOutPermit(loPermit)))
        loClient.doConfirmProcess(loPermit)
        ' A second confirmation fails because the permit is no longer open, so the
        ' open-to-confirmed step runs once only.
        Assert.Contains("open permit can be confirmed", Fault(Sub() loClient.doConfirmProcess(loPermit)))
        loClient.doMoveOutPermit(loPermit)
        Assert.Equal(BLT00100CLS.STATUS_MOVED_OUT, loClient.Svc_R_GetRecord(loPermit).CTRANS_STATUS)
        Assert.Contains("confirmed permit can be moved out", Fault(Sub() loClient.doMoveOutPermit(loPermit)))
    End Sub

    <Fact>
    Public Sub PermitGridAppliesEachFilterUnlessItsAllFlag()
        ' R1 in building B1 stays open and R2 in B2 is confirmed, so a building filter and a
        ' status filter each pick a different one.
        Permit("BLTP3", "R1", "B1")
        Permit("BLTP3", "R2", "B2")
        Client(Of IBLT00100Service)("BLT00100Service").doConfirmProcess(New BLT00100DTO With {.CPROPERTY_ID = "BLTP3", .CREF_NO = "R2"})
        ' Setting the all flags for floor, unit, tenant and transaction type switches those
        ' filters off. Only building and status are then left to test.
        Dim laAll = {"LALL_FLOOR", "true", "LALL_UNIT", "true", "LALL_TENANT", "true", "LALL_TRANS_TYPE", "true"}

        ' With every status allowed, building B2 alone selects R2.
        Dim loByBuilding = Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getGridLivingPermitList(),
            laAll.Concat({"CPROPERTY_ID", "BLTP3", "CBUILDING_ID", "B2", "LALL_TRANS_STATUS", "true"}).ToArray())
        Assert.Equal({"R2"}, loByBuilding.Select(Function(r) r.CREF_NO))
        ' All buildings, but status open: R2 is confirmed, so only R1 remains.
        Dim loByStatus = Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getGridLivingPermitList(),
            laAll.Concat({"CPROPERTY_ID", "BLTP3", "LALL_BUILDING", "true", "CTRANS_STATUS", BLT00100CLS.STATUS_OPEN}).ToArray())
        Assert.Equal({"R1"}, loByStatus.Select(Function(r) r.CREF_NO))
    End Sub

    <Fact>
    Public Sub PermitPickListsFollowTheChosenPropertyBuildingFloorAndUnit()
        ' Of two properties only BLTP4 is linked to user U1 on the next line, so the property pick
        ' list must leave out BLTP5.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BLT4', 'BLTP4', 'Tower'), ('BLT4', 'BLTP5', 'Hidden')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BLT4', 'U1', 'BLTP4')")
        Sql("INSERT INTO BUILDING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CBUILDING_NAME) VALUES ('BLT4', 'BLTP4', 'B1', 'North')")
        Sql("INSERT INTO FLOOR (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CFLOOR_NAME) VALUES ('BLT4', 'BLTP4', 'B1', 'F1', 'First')")
        Sql("INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES ('BLT4', 'BLTP4', 'B1', 'F1', 'U1'), ('BLT4', 'BLTP4', 'B1', 'F1', 'U2')")
        ' The only tenant sits in unit U2, so the tenant pick list filtered by U2 returns T1.
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES ('BLT4', 'BLTP4', 'T1', 'Ann', 'B1', 'F1', 'U2')")
        ' INSERT OR IGNORE skips code rows another test may already have added. For the same
        ' reason, the code lists below are checked with Contains rather than Equal.
        Sql("INSERT OR IGNORE INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('EN', 'GENDER', 'F', 'Female'), ('EN', 'ID_TYPE', 'PAS', 'Passport'), " &
            "('EN', 'NATIONALITY', 'ID', 'Indonesian'), ('EN', 'RELATION', 'SPO', 'Spouse'), ('EN', 'BLT_TRANS_TYPE', 'NEW', 'New permit')")
        Dim laFloor = {"CPROPERTY_ID", "BLTP4", "CBUILDING_ID", "B1", "CFLOOR_ID", "F1", "CUSER_ID", "U1"}
        ' Codes streams any pick-list operation as ComboboxDTO rows and keeps only their codes.
        Dim Codes = Function(poCall As Func(Of IBLT00100StreamingService, Channels.Message), paContext As String()) _
            Stream(Of IBLT00100StreamingService, ComboboxDTO)(BLT, poCall, paContext).Select(Function(r) r.CCODE)

        Assert.Equal({"BLTP4"}, Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getCmbProperty(),
            "CCOMPANY_ID", "BLT4", "CUSER_ID", "U1").Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"B1"}, Codes(Function(c) c.getCmbBuilding(), laFloor))
        Assert.Equal({"F1"}, Codes(Function(c) c.getCmbFloor(), laFloor))
        ' The unit list is not narrowed by tenant, so both units of floor F1 appear, in code
        ' order.
        Assert.Equal({"U1", "U2"}, Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getCmbUnit(), laFloor).Select(Function(r) r.CUNIT_ID))
        Assert.Equal({"Ann"}, Stream(Of IBLT00100StreamingService, BLT00100CommonDTO)(BLT, Function(c) c.getLookupUnit(), laFloor).Select(Function(r) r.CTENANT_NAME))
        ' Adding CUNIT_ID U2 to the floor context narrows the tenant list to the tenant living in
        ' that unit.
        Assert.Equal({"T1"}, Codes(Function(c) c.getCmbTenant(), laFloor.Concat({"CUNIT_ID", "U2"}).ToArray()))
        Assert.Contains("F", Codes(Function(c) c.getCmbGender(), laFloor))
        Assert.Contains("PAS", Codes(Function(c) c.getCmbIDType(), laFloor))
        Assert.Contains("ID", Codes(Function(c) c.getCmbNationality(), laFloor))
        Assert.Contains("SPO", Codes(Function(c) c.getCmbRelation(), laFloor))
        Assert.Contains("NEW", Codes(Function(c) c.getCmbTransType(), {}))
        ' The status pick list is checked with Equal, so its three statuses must come in exactly
        ' this order.
        Assert.Equal({BLT00100CLS.STATUS_OPEN, BLT00100CLS.STATUS_CONFIRMED, BLT00100CLS.STATUS_MOVED_OUT}, Codes(Function(c) c.getCmbTransStatus(), {}))
    End Sub

    <Fact>
    Public Sub ReportListsThePeopleOfThePermitsInTheRangesOfTheReportType()
        Dim loClient = Client(Of IBLT00100Service)("BLT00100Service")
        ' R1 in building B1 holds Ann (F, ID, 30), Bob (M, ID, 8) and Cid (M, SG, 40). R2 in B3
        ' holds Dan, and R3 in B1 holds Eve. Only R1 and R2 are confirmed.
        Permit("BLRP1", "R1", "B1", Member("Ann", "F", "ID", 30), Member("Bob", "M", "ID", 8), Member("Cid", "M", "SG", 40))
        Permit("BLRP1", "R2", "B3", Member("Dan", "M", "ID", 30))
        Permit("BLRP1", "R3", "B1", Member("Eve", "F", "ID", 30))
        loClient.doConfirmProcess(New BLT00100DTO With {.CPROPERTY_ID = "BLRP1", .CREF_NO = "R1"})
        loClient.doConfirmProcess(New BLT00100DTO With {.CPROPERTY_ID = "BLRP1", .CREF_NO = "R2"})
        ' The building range B1–B2 drops R2 (B3), the nationality range ID–ID drops Cid (SG), and
        ' the confirmed report type drops the open R3. That leaves Ann and Bob.
        Dim laRanges = {"CPROPERTY_ID", "BLRP1", "CBUILDING_ID_FROM", "B1", "CBUILDING_ID_TO", "B2", "CNATIONALITY_FROM", "ID", "CNATIONALITY_TO", "ID",
                        "CREPORT_TYPE", BLT00100CLS.STATUS_CONFIRMED}
        ' Names appends each case's extra context to the shared ranges and renders each row as
        ' name and age.
        Dim Names = Function(paContext As String()) Stream(Of IBLR00100StreamingService, BLR00100Common.BLR00100CommonDTO)(BLR,
            Function(c) c.getReport(), laRanges.Concat(paContext).ToArray()).Select(Function(r) $"{r.CMEMBER_NAME} {r.IAGE}")

        Assert.Equal({"Ann 30", "Bob 8"}, Names({}))
        Assert.Equal({"Bob 8"}, Names({"CGENDER", "M"}))
        ' With LAGE on, the 18–65 range keeps Ann at 30 and drops Bob at 8.
        Assert.Equal({"Ann 30"}, Names({"LAGE", "true", "IAGE_FROM", "18", "IAGE_TO", "65"}))
    End Sub

    <Fact>
    Public Sub ReportPickLists()
        ' BLRP3 is not linked to user U1, so neither it nor its building B9 may appear in the
        ' lists below.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BLR2', 'BLRP2', 'Tower'), ('BLR2', 'BLRP3', 'Hidden')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BLR2', 'U1', 'BLRP2')")
        Sql("INSERT INTO BUILDING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CBUILDING_NAME) VALUES ('BLR2', 'BLRP2', 'B1', 'North'), ('BLR2', 'BLRP3', 'B9', 'Far')")
        Sql("INSERT OR IGNORE INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('EN', 'GENDER', 'M', 'Male'), ('EN', 'NATIONALITY', 'SG', 'Singaporean')")
        ' Every report pick list gets the same company, user and property context.
        Dim Codes = Function(poCall As Func(Of IBLR00100StreamingService, Channels.Message)) Stream(Of IBLR00100StreamingService, BLR00100Common.ComboboxDTO)(BLR,
            poCall, "CCOMPANY_ID", "BLR2", "CUSER_ID", "U1", "CPROPERTY_ID", "BLRP2").Select(Function(r) r.CCODE)

        Assert.Equal({"BLRP2"}, Codes(Function(c) c.GetCmbProperty()))
        Assert.Equal({"B1"}, Codes(Function(c) c.getCmbBuilding()))
        Assert.Contains("M", Codes(Function(c) c.getCmbGender()))
        Assert.Contains("SG", Codes(Function(c) c.getCmbNationality()))
    End Sub

End Class
