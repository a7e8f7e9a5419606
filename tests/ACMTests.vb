Imports ACM00100Back
Imports ACM00100Common

''' <summary>
''' Each test works under its own company id (ACM1 to ACM5), so rows stored by one test never reach
''' the lists another test checks.
''' </summary>
Public Class ACMTests

    <Fact>
    Public Sub CardSetupOfAPropertyIsSavedAndRead()
        ' AddEditRead gets the new record and an edit; the test expects the record that comes back
        ' to carry the edit (price 50 changed to 75.5) and to keep the fields the edit left alone,
        ' such as payment type CASH.
        Dim loSetup = AddEditRead(Client(Of IACM00100Service)("ACM00100Service"),
            New ACM00100DTO With {.CCOMPANY_ID = "ACM1", .CPROPERTY_ID = "ACMP1", .NCARD_PRICE = 50D, .CPAYMENT_TYPE = "CASH"},
            Sub(r) r.NCARD_PRICE = 75.5D)
        Assert.Equal(75.5D, loSetup.NCARD_PRICE)
        Assert.Equal("CASH", loSetup.CPAYMENT_TYPE)
    End Sub

    <Fact>
    Public Sub AccessAreaIsSavedAndRead()
        ' The edit turns LACTIVE from True to False, so the False assertion shows the edited flag
        ' and not the added one, while the name from the add must survive.
        Dim loArea = AddEditRead(Client(Of IACM00102Service)("ACM00102Service"),
            New ACM00102DTO With {.CCOMPANY_ID = "ACM2", .CPROPERTY_ID = "ACMP2", .CAREA_ID = "LOBBY", .CAREA_NAME = "Lobby", .LACTIVE = True},
            Sub(r) r.LACTIVE = False)
        Assert.Equal("Lobby", loArea.CAREA_NAME)
        Assert.False(loArea.LACTIVE)
    End Sub

    <Fact>
    Public Sub DoorIsSavedAndRead()
        ' Only CAREA_ID is edited, from LOBBY to GARAGE; the door name set on add must remain.
        Dim loDoor = AddEditRead(Client(Of IACM00103Service)("ACM00103Service"),
            New ACM00103DTO With {.CCOMPANY_ID = "ACM3", .CPROPERTY_ID = "ACMP3", .CDOOR_ID = "D1", .CDOOR_NAME = "Main gate", .CAREA_ID = "LOBBY"},
            Sub(r) r.CAREA_ID = "GARAGE")
        Assert.Equal("Main gate", loDoor.CDOOR_NAME)
        Assert.Equal("GARAGE", loDoor.CAREA_ID)
    End Sub

    <Fact>
    Public Sub TimeZoneIsSavedAndRead()
        Dim loZone = AddEditRead(Client(Of IACM00104Service)("ACM00104Service"),
            New ACM00104DTO With {.CCOMPANY_ID = "ACM4", .CPROPERTY_ID = "ACMP4", .CTIME_ZONE_ID = "DAY", .CTIME_ZONE_NAME = "Office hours",
            .CSTART_TIME = "08:00", .CEND_TIME = "17:00"},
            Sub(r) r.CEND_TIME = "18:00")
        ' The start time comes from the add and the end time from the edit, so both are checked in
        ' one array: 08:00 kept, 17:00 replaced by 18:00.
        Assert.Equal({"08:00", "18:00"}, {loZone.CSTART_TIME, loZone.CEND_TIME})
    End Sub

    <Fact>
    Public Sub PickListsGiveTheUsersPropertiesAndThePaymentTypesOfTheLanguage()
        ' Three properties of company ACM5; USER_PROPERTY gives user U1 ACMP51 and ACMP53 and user
        ' U2 only ACMP52.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('ACM5', 'ACMP51', 'Tower'), ('ACM5', 'ACMP52', 'Mall'), ('ACM5', 'ACMP53', 'Park')")
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('ACM5', 'U1', 'ACMP51'), ('ACM5', 'U1', 'ACMP53'), ('ACM5', 'U2', 'ACMP52')")
        ' Two PAYMENT_TYPE codes and one CARD_TYPE code under language ACM; the CARD_TYPE row must
        ' not show in the payment-type list.
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('ACM', 'PAYMENT_TYPE', 'CASH', 'Cash'), ('ACM', 'PAYMENT_TYPE', 'CARD', 'Debit card'), ('ACM', 'CARD_TYPE', 'GUEST', 'Guest')")

        ' The trailing strings are name and value pairs of the streaming context: company ACM5 and
        ' user U1.
        Dim loProperties = Stream(Of IACM00100StreamingService, ComboBoxDTO)("ACM00100StreamingService", Function(c) c.GetCmbProperty(),
            "CCOMPANY_ID", "ACM5", "CUSER_ID", "U1")
        ' U2's Mall is left out; Tower before Park follows the ids ACMP51 and ACMP53, not the
        ' names, which would put Park first.
        Assert.Equal({"Tower", "Park"}, loProperties.Select(Function(r) r.CNAME))
        Dim loTypes = Stream(Of IACM00100StreamingService, ComboBoxDTO)("ACM00100StreamingService", Function(c) c.getCmbPaymentType(), "CLANG_ID", "ACM")
        ' CARD comes before CASH although stored after it, and "Cash" would sort before "Debit
        ' card", so the list is expected in code order; GUEST of class CARD_TYPE is absent.
        Assert.Equal({"CARD", "CASH"}, loTypes.Select(Function(r) r.CCODE))
    End Sub

End Class
