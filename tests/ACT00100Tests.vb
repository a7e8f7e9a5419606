Imports ACT00100Back
Imports ACT00100Common

''' <summary>
''' Each test uses its own company and property ids (ACT1 to ACT5, ACTP1 to ACTP9), so one test's
''' rows stay out of another's lists.
''' </summary>
Public Class ACT00100Tests

    ''' <summary>
    ''' Builds the context for a unit, always building B1, floor F1 and unit U01 of the given
    ''' property, then appends any further name and value pairs; Context("ACTP5", "ICARD_TYPE", "1")
    ''' gives ten strings ending in ICARD_TYPE, 1.
    ''' </summary>
    Private Shared Function Context(pcProperty As String, ParamArray paMore() As String) As String()
        Return {"CPROPERTY_ID", pcProperty, "CBUILDING_ID", "B1", "CFLOOR_ID", "F1", "CUNIT_ID", "U01"}.Concat(paMore).ToArray()
    End Function

    <Fact>
    Public Sub CardRequestIsSavedAndRead()
        ' The request is added without a card number and the edit sets C100.
        Dim loRequest = AddEditRead(Client(Of IACT00100Service)("ACT00100Service"),
            New ACT00100DTO With {.CCOMPANY_ID = "ACT1", .CPROPERTY_ID = "ACTP1", .CREQUEST_NO = "R001", .CBUILDING_ID = "B1",
            .CFLOOR_ID = "F1", .CUNIT_ID = "U01", .CTENANT_ID = "T1", .ICARD_TYPE = 1, .NCARD_PRICE = 20D},
            Sub(r) r.CCARD_NO = "C100")
        Assert.Equal("C100", loRequest.CCARD_NO)
        ' The numbers are compared as text: ICARD_TYPE 1 gives "1" and NCARD_PRICE 20D gives "20",
        ' all set on add and kept through the edit.
        Assert.Equal({"T1", "1", "20"}, {loRequest.CTENANT_ID, CStr(loRequest.ICARD_TYPE), CStr(loRequest.NCARD_PRICE)})
    End Sub

    <Fact>
    Public Sub CardPriceComesFromThePropertysSetup()
        ' The price 35.5 stored for ACTP2 is what getPriceFromSystemParam must return.
        Sql("INSERT INTO ACCESS_CARD_SETUP (CCOMPANY_ID, CPROPERTY_ID, NCARD_PRICE) VALUES ('ACT2', 'ACTP2', 35.5)")
        Dim loClient = Client(Of IACT00100Service)("ACT00100Service")

        Assert.Equal(35.5D, loClient.getPriceFromSystemParam("ACTP2").NCARD_PRICE)
        ' ACTP9 has no setup row, so the call is expected to fail with a fault whose message
        ' contains "not found".
        Assert.Contains("not found", Fault(Sub() loClient.getPriceFromSystemParam("ACTP9")))
    End Sub

    <Fact>
    Public Sub PickListsGiveTheUsersPropertiesTheUnitsTenantsAndThePaymentTypes()
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('ACT3', 'ACTP3', 'Tower'), ('ACT3', 'ACTP4', 'Mall')")
        ' U1 is linked only to ACTP4 (Mall), so U1's property list must hold just Mall although
        ' ACTP3 exists too.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('ACT3', 'U1', 'ACTP4')")
        ' Two tenants of ACTP3 on floor F1 of B1, in units U01 and U02; Context fixes unit U01, so
        ' only Ann is expected.
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES " &
            "('ACT3', 'ACTP3', 'T1', 'Ann', 'B1', 'F1', 'U01'), ('ACT3', 'ACTP3', 'T2', 'Bob', 'B1', 'F1', 'U02')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('ACT', 'PAYMENT_TYPE', 'CASH', 'Cash')")

        Assert.Equal({"Mall"}, Stream(Of IACT00100StreamingService, ComboBoxDTO)("ACT00100StreamingService", Function(c) c.GetCmbProperty(),
            "CCOMPANY_ID", "ACT3", "CUSER_ID", "U1").Select(Function(r) r.CNAME))
        Assert.Equal({"Ann"}, Stream(Of IACT00100StreamingService, ACT00100CommonDTO)("ACT00100StreamingService", Function(c) c.GetCmbTenant(),
            Context("ACTP3")).Select(Function(r) r.CNAME))
        Assert.Equal({"Cash"}, Stream(Of IACT00100StreamingService, ComboBoxDTO)("ACT00100StreamingService", Function(c) c.getCmbPaymentType(),
            "CLANG_ID", "ACT").Select(Function(r) r.CNAME))
    End Sub

    <Fact>
    Public Sub ReplacementCardsAreTheUnitsCardsOfTheKindNotReplacedYet()
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME) VALUES ('ACT5', 'ACTP5', 'T1', 'Ann')")
        ' Type-1 cards of unit U01 are C1, C2 and C3, but C3 is the replacement of C2, so C2 drops
        ' out; P1 is type 2 and C9 belongs to unit U02, which leaves C1 and C3.
        Sql("INSERT INTO ACCESS_CARD_REQUEST (CCOMPANY_ID, CPROPERTY_ID, CREQUEST_NO, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CTENANT_ID, ICARD_TYPE, CCARD_NO, " &
            "CREPLACEMENT_CARD_NO) VALUES ('ACT5', 'ACTP5', 'R1', 'B1', 'F1', 'U01', 'T1', 1, 'C1', NULL), ('ACT5', 'ACTP5', 'R2', 'B1', 'F1', 'U01', 'T1', 1, 'C2', NULL), " &
            "('ACT5', 'ACTP5', 'R3', 'B1', 'F1', 'U01', 'T1', 1, 'C3', 'C2'), ('ACT5', 'ACTP5', 'R4', 'B1', 'F1', 'U01', 'T1', 2, 'P1', NULL), " &
            "('ACT5', 'ACTP5', 'R5', 'B1', 'F1', 'U02', 'T1', 1, 'C9', NULL)")

        Dim loCards = Stream(Of IACT00100StreamingService, ACT00100CommonDTO)("ACT00100StreamingService", Function(c) c.GetCmbReplacementCardNo(),
            Context("ACTP5", "ICARD_TYPE", "1"))
        Assert.Equal({"C1", "C3"}, loCards.Select(Function(r) r.CCODE))
        ' The tenant name comes from the TENANT row of T1, stored on its own above.
        Assert.Equal("Ann", loCards(0).CNAME)
    End Sub

End Class
