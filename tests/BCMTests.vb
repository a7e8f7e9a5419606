Imports BCM00100Back
Imports BCM00200Back
Imports BCM00300Back
Imports BCM00100Common
Imports BCM00200Common
Imports BCM00300Common

''' <summary>
''' Each test works under its own company and property ids (BCM1 to BCM6), so stored rows stay out
''' of other tests' lists.
''' </summary>
Public Class BCMTests

    ''' <summary>
    ''' Stores two properties for the company, its id plus P1 (Tower) and plus P2 (Mall), joined in
    ''' SQL with ||, and links user U1 only to the P2 one; "BCM2" gives BCM2P1 and BCM2P2.
    ''' </summary>
    Private Shared Sub StoreProperties(pcCompany As String)
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@CCOMPANY_ID, @CCOMPANY_ID || 'P1', 'Tower'), (@CCOMPANY_ID, @CCOMPANY_ID || 'P2', 'Mall')",
            New With {.CCOMPANY_ID = pcCompany})
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@CCOMPANY_ID, 'U1', @CCOMPANY_ID || 'P2')", New With {.CCOMPANY_ID = pcCompany})
    End Sub

    <Fact>
    Public Sub CardSetupIsSavedAndRead()
        ' The edit raises the deposit from 100 to 150, while the fee of 10 set on add must remain.
        Dim loSetup = AddEditRead(Client(Of IBCM00100Service)("BCM00100Service"),
            New BCM00100DTO With {.CCCOMPANY_ID = "BCM1", .CPROPERTY_ID = "BCMP1", .NCARD_FEE = 10D, .NDEPOSIT = 100D, .CPAYMENT_TYPE = "CASH"},
            Sub(r) r.NDEPOSIT = 150D)
        Assert.Equal({10D, 150D}, {loSetup.NCARD_FEE, loSetup.NDEPOSIT})
    End Sub

    <Fact>
    Public Sub CardSetupPickListsGiveTheCompanysPropertiesAndThePaymentTypes()
        StoreProperties("BCM2")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BCM', 'PAYMENT_TYPE', 'CASH', 'Cash')")

        ' No user is sent and both Tower and Mall are expected, so this property list is not cut
        ' down by USER_PROPERTY.
        Assert.Equal({"Tower", "Mall"}, Stream(Of IBCM00100StreamingService, BCM00100CommonDTO)("BCM00100StreamingService",
            Function(c) c.getCmbProperty(), "CCOMPANY_ID", "BCM2").Select(Function(r) r.CNAME))
        Assert.Equal({"Cash"}, Stream(Of IBCM00100StreamingService, BCM00100CommonDTO)("BCM00100StreamingService",
            Function(c) c.getCmbPaymentType(), "CLANG_ID", "BCM").Select(Function(r) r.CNAME))
    End Sub

    <Fact>
    Public Sub UnitCardLimitIsSavedAndRead()
        ' The card limit is added as 2 and edited to 4.
        Dim loUnit = AddEditRead(Client(Of IBCM00200Service)("BCM00200Service"),
            New BCM00200DTO With {.CCOMPANY_ID = "BCM3", .CPROPERTY_ID = "BCMP3", .CBUILDING_ID = "B1", .CFLOOR_ID = "F1", .CUNIT_ID = "U01", .NMAX_CARD = 2},
            Sub(r) r.NMAX_CARD = 4)
        Assert.Equal(4, loUnit.NMAX_CARD)
    End Sub

    <Fact>
    Public Sub UnitListGivesTheUnitsOfAPropertyTheUserSeesWithTheirLimit()
        StoreProperties("BCM4")
        ' BCM4P2 has two units and BCM4P1 one; only U02 of BCM4P2 gets a CARD_UNIT_SETUP row
        ' below.
        Sql("INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME) VALUES " &
            "('BCM4', 'BCM4P2', 'B1', 'F1', 'U01', 'Shop 1'), ('BCM4', 'BCM4P2', 'B1', 'F1', 'U02', 'Shop 2'), ('BCM4', 'BCM4P1', 'B1', 'F1', 'U01', 'Flat')")
        Sql("INSERT INTO CARD_UNIT_SETUP (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, NMAX_CARD) VALUES ('BCM4', 'BCM4P2', 'B1', 'F1', 'U02', 3)")

        Dim loUnits = Stream(Of IBCM00200StreamingService, BCM00200CommonDTO)("BCM00200StreamingService", Function(c) c.GetUnitList(),
            "CPROPERTY_ID", "BCM4P2", "CUSER_ID", "U1")
        ' Shop 1 has no setup row and is expected with limit 0, Shop 2 with the 3 of its setup
        ' row; the Flat of the other property never appears.
        Assert.Equal({"Shop 1:0", "Shop 2:3"}, loUnits.Select(Function(r) r.CNAME & ":" & r.NMAX_CARD))
        ' U1 is not linked to BCM4P1, so its unit list is expected empty even though the property
        ' has a unit.
        Assert.Empty(Stream(Of IBCM00200StreamingService, BCM00200CommonDTO)("BCM00200StreamingService", Function(c) c.GetUnitList(),
            "CPROPERTY_ID", "BCM4P1", "CUSER_ID", "U1"))
        ' With user U1 sent, this property list keeps only the Mall U1 is linked to.
        Assert.Equal({"Mall"}, Stream(Of IBCM00200StreamingService, BCM00200CommonDTO)("BCM00200StreamingService", Function(c) c.GetCmbProperty(),
            "CCOMPANY_ID", "BCM4", "CUSER_ID", "U1").Select(Function(r) r.CNAME))
    End Sub

    <Fact>
    Public Sub CardIsSavedAndRead()
        ' The status is added as A and edited to L, the card type from the add must remain.
        Dim loCard = AddEditRead(Client(Of IBCM00300Service)("BCM00300Service"),
            New BCM00300DTO With {.CCCOMPANY_ID = "BCM5", .CPROPERTY_ID = "BCMP5", .CCARD_NO = "C1", .CCARD_TYPE = "GUEST", .CSTATUS = "A"},
            Sub(r) r.CSTATUS = "L")
        Assert.Equal({"GUEST", "L"}, {loCard.CCARD_TYPE, loCard.CSTATUS})
    End Sub

    <Fact>
    Public Sub CardListsGiveTheCardsOfAPropertyTheUserSeesTheCardTypesAndTheCompanysProperties()
        StoreProperties("BCM6")
        Sql("INSERT INTO CARD (CCOMPANY_ID, CPROPERTY_ID, CCARD_NO, CCARD_TYPE, CSTATUS) VALUES ('BCM6', 'BCM6P2', 'C2', 'GUEST', 'A'), ('BCM6', 'BCM6P2', 'C1', 'STAFF', 'L'), " &
            "('BCM6', 'BCM6P1', 'C3', 'GUEST', 'A')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BCM', 'CARD_TYPE', 'GUEST', 'Guest')")

        Dim loCards = Stream(Of IBCM00300StreamingService, BCM00300CommonDTO)("BCM00300StreamingService", Function(c) c.getCardList(),
            "CPROPERTY_ID", "BCM6P2", "CUSER_ID", "U1")
        ' C1 comes before C2 although stored after it, so the list is expected in card number
        ' order; C3 of BCM6P1 is left out.
        Assert.Equal({"C1 STAFF L", "C2 GUEST A"}, loCards.Select(Function(r) $"{r.CCODE} {r.CCARD_TYPE} {r.CSTATUS}"))
        ' Only GUEST is stored under class CARD_TYPE for language BCM.
        Assert.Equal({"Guest"}, Stream(Of IBCM00300StreamingService, BCM00300CommonDTO)("BCM00300StreamingService", Function(c) c.getCmbCardType(),
            "CLANG_ID", "BCM").Select(Function(r) r.CNAME))
        ' No user is sent here, so both of the company's properties are expected.
        Assert.Equal({"Tower", "Mall"}, Stream(Of IBCM00300StreamingService, BCM00300CommonDTO)("BCM00300StreamingService", Function(c) c.getCmbProperty(),
            "CCOMPANY_ID", "BCM6").Select(Function(r) r.CNAME))
    End Sub

End Class
