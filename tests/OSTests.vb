Imports OSI00100Back
Imports OSI00100Common
Imports OSI00200Common
Imports OSM00100Common
Imports OSI00200Back
Imports OSM00100Back
Imports OSR00100Common
Imports OSR00200Common

''' <summary>Vendors and ordering: OSI00100, OSI00200, OSM00100, OSM00102, OSM00103, OSR00100, OSR00200.</summary>
Public Class OSTests

    ''' <summary>Company pcCompany: properties OSP1 (seen by U1) and OSP2, and at OSP1 vendors V1 Bakery and V2 Laundry.</summary>
    Private Shared Sub Seed(pcCompany As String)
        ' The anonymous object's property C binds every @C in the inserts below, so one seed
        ' serves any company code.
        Dim loKey = New With {.C = pcCompany}
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@C, 'OSP1', 'Tower A'), (@C, 'OSP2', 'Tower B')", loKey)
        ' Only OSP1 is linked to U1, so property pick lists for U1 leave OSP2 out.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@C, 'U1', 'OSP1')", loKey)
        Sql("INSERT INTO VENDOR (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CVENDOR_NAME) VALUES (@C, 'OSP1', 'V1', 'Bakery'), (@C, 'OSP1', 'V2', 'Laundry')", loKey)
    End Sub

    ''' <summary>
    ''' Reads each row's CCODE property by late binding and joins the codes with commas. Any row
    ''' type with a CCODE property works, and one without it fails at run time.
    ''' </summary>
    Private Shared Function Codes(Of TContract, TRow)(pcClass As String, poCall As Func(Of TContract, Channels.Message), ParamArray paContext() As String) As String
        Return String.Join(",", Stream(Of TContract, TRow)(pcClass, poCall, paContext).Select(Function(r) CallByName(r, "CCODE", CallType.Get)))
    End Function

    <Fact>
    Public Sub ProductInquiryListsTheUsersPropertiesFilteredVendorsAndTheirProducts()
        Seed("OS1")
        Sql("INSERT INTO VENDOR_PRODUCT (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CPRODUCT_ID, CPRODUCT_NAME, NPRICE) VALUES ('OS1', 'OSP1', 'V1', 'P1', 'Bread', 2.5)")
        Const SVC = "OSI00100StreamingService"

        ' OSP2 exists but is not linked to U1, so only OSP1 is expected.
        Assert.Equal("OSP1", Codes(Of IOSI00100StreamingService, OSI00100CommonDTO)(SVC, Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "OS1", "CUSER_LOGIN", "U1"))
        ' The lowercase filter "laun" picks Laundry and not Bakery, so the filter matches part of
        ' the vendor name regardless of case.
        Assert.Equal("V2", Codes(Of IOSI00100StreamingService, OSI00100CommonDTO)(SVC, Function(c) c.GetVendorList(),
            "CCOMPANY_ID", "OS1", "CPROPERTY_ID", "OSP1", "CFILTER", "laun"))
        Dim loProducts = Stream(Of IOSI00100StreamingService, OSI00100CommonDTO)(SVC, Function(c) c.GetProductList(),
            "CCOMPANY_ID", "OS1", "CPROPERTY_ID", "OSP1", "CVENDOR_ID", "V1")
        ' Single also asserts that V1 has exactly one product at OSP1.
        Assert.Equal(2.5D, loProducts.Single().NPRICE)
    End Sub

    <Fact>
    Public Sub ProductRecordIsAddedReadAndEdited()
        ' Nothing is seeded for OS2, so the product record is expected to save without any VENDOR
        ' or PROPERTY rows.
        Dim loClient = Client(Of IOSI00100Service)("OSI00100Service")
        Dim loProduct = New OSI00100DTO With {.CCOMPANY_ID = "OS2", .CPROPERTY_ID = "OSP1", .CVENDOR_ID = "V1", .CPRODUCT_ID = "P1", .CPRODUCT_NAME = "Bread", .NPRICE = 2}

        loClient.Svc_R_Save(loProduct, eCRUDMode.AddMode)
        ' Adding the same key again must fault with "already exists".
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(loProduct, eCRUDMode.AddMode)))
        loProduct.NPRICE = 3
        loClient.Svc_R_Save(loProduct, eCRUDMode.EditMode)
        Assert.Equal(3D, loClient.Svc_R_GetRecord(loProduct).NPRICE)
    End Sub

    <Fact>
    Public Sub VendorInquiryShowsTheGridAndAnImageByItsStorageId()
        Seed("OS3")
        ' The product refers to its image by CSTORAGE_ID, and the bytes are kept separately in
        ' IMAGE_STORAGE.
        Sql("INSERT INTO VENDOR_PRODUCT (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CPRODUCT_ID, CPRODUCT_NAME, CSTORAGE_ID) VALUES ('OS3', 'OSP1', 'V1', 'P1', 'Bread', 'OSI-IMG1')")
        Sql("INSERT INTO IMAGE_STORAGE (CSTORAGE_ID, OIMAGE) VALUES ('OSI-IMG1', @OIMAGE)", New With {.OIMAGE = New Byte() {7, 8}})
        Const SVC = "OSI00200StreamingService"

        Assert.Equal("V1", Codes(Of IOSI00200StreamingService, OSI00200CommonDTO)(SVC, Function(c) c.GetCmbVendor(),
            "CCOMPANY_ID", "OS3", "CPROPERTY_ID", "OSP1", "CFILTER", "bak"))
        ' The storage ID is taken from the grid row rather than from the literal, so the grid must
        ' carry it through for the image read to succeed.
        Dim lcStorageId = Stream(Of IOSI00200StreamingService, OSI00200CommonDTO)(SVC, Function(c) c.GetGridList(),
            "CCOMPANY_ID", "OS3", "CPROPERTY_ID", "OSP1", "CVENDOR_ID", "V1").Single().CSTORAGE_ID
        Dim loClient = Client(Of IOSI00200Service)("OSI00200Service")
        Assert.Equal(New Byte() {7, 8}, loClient.GetImageFromStorage(lcStorageId).OIMAGE)
        ' An unknown storage ID faults with "not found" instead of returning an empty image.
        Assert.Contains("not found", Fault(Sub() loClient.GetImageFromStorage("OSI-NONE")))
    End Sub

    <Fact>
    Public Sub VendorSetupIsListedAddedEditedAndDeleted()
        Seed("OS4")
        ' The setup list shows both seeded vendors of OSP1 before any setup record exists.
        Assert.Equal("V1,V2", Codes(Of IOSM00100StreamingService, OSM00100CommonDTO)("OSM00100StreamingService", Function(c) c.GetVendorList(),
            "CCOMPANY_ID", "OS4", "CPROPERTY_ID", "OSP1"))
        Dim loClient = Client(Of IOSM00100Service)("OSM00100Service")
        Dim loSetup = New OSM00100DTO With {.CCOMPANY_ID = "OS4", .CPROPERTY_ID = "OSP1", .CVENDOR_ID = "V1", .NREVENUE_SHARE_PCT = 10}

        ' The add returns the vendor's name from the seeded VENDOR row, although loSetup never set
        ' it.
        Assert.Equal("Bakery", loClient.Svc_R_Save(loSetup, eCRUDMode.AddMode).CVENDOR_NAME)
        loSetup.NREVENUE_SHARE_PCT = 12.5D
        loClient.Svc_R_Save(loSetup, eCRUDMode.EditMode)
        Assert.Equal(12.5D, loClient.Svc_R_GetRecord(loSetup).NREVENUE_SHARE_PCT)
        loClient.Svc_R_Delete(loSetup)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loSetup)))
    End Sub

    <Fact>
    Public Sub CustomDayOffsAreAddedListedEditedAndDeleted()
        Dim loClient = Client(Of IOSM00100DayOffService)("OSM00100DayOffService")
        Dim loDayOff = New OSM00100DayOffDTO With {.CCOMPANY_ID = "OS5", .CPROPERTY_ID = "OSP1", .CVENDOR_ID = "V1", .CDAY_OFF_DATE = "20240817", .CDESCRIPTION = "Holiday"}
        ' This is a lambda, so each call streams the list afresh. The first call must see the
        ' added day off, and the second must see none after the delete.
        Dim lfList = Function() Stream(Of IOSM00100StreamingService, OSM00100CommonDTO)("OSM00100StreamingService", Function(c) c.GetCustomDayOffList(),
            "CCOMPANY_ID", "OS5", "CPROPERTY_ID", "OSP1", "CVENDOR_ID", "V1")

        loClient.Svc_R_Save(loDayOff, eCRUDMode.AddMode)
        loDayOff.CDESCRIPTION = "Independence Day"
        loClient.Svc_R_Save(loDayOff, eCRUDMode.EditMode)
        Assert.Equal("Independence Day", loClient.Svc_R_GetRecord(loDayOff).CDESCRIPTION)
        ' Day-off rows carry the date string in CCODE.
        Assert.Equal({"20240817"}, lfList().Select(Function(r) r.CCODE))
        loClient.Svc_R_Delete(loDayOff)
        Assert.Empty(lfList())
    End Sub

    <Fact>
    Public Sub VendorUserIsSavedReadAndListedWithTheRolesOfALanguage()
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('OS6', 'U1', 'Ann')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('EN', 'VENDOR_USER_ROLE', 'CASHIER', 'Cashier'), ('ID', 'VENDOR_USER_ROLE', 'CASHIER', 'Kasir')")
        Dim loClient = Client(Of IOSM00103Service)("OSM00103Service")
        ' The role OWNER is not in CODE_LIST, yet the add is still expected to succeed.
        Dim loUser = New OSM00103DTO With {.CCOMPANY_ID = "OS6", .CPROPERTY_ID = "OSP1", .CVENDOR_ID = "V1", .CUSER_ID = "U1", .CROLE_ID = "OWNER"}

        ' The add returns the user's name from the seeded USERS row.
        Assert.Equal("Ann", loClient.Svc_R_Save(loUser, eCRUDMode.AddMode).CUSER_NAME)
        loUser.CROLE_ID = "CASHIER"
        loClient.Svc_R_Save(loUser, eCRUDMode.EditMode)
        Assert.Equal("CASHIER", loClient.Svc_R_GetRecord(loUser).CROLE_ID)
        Dim loUsers = Stream(Of IOSM00100StreamingService, OSM00100CommonDTO)("OSM00100StreamingService", Function(c) c.GetVendorUserList(),
            "CCOMPANY_ID", "OS6", "CPROPERTY_ID", "OSP1", "CVENDOR_ID", "V1")
        Assert.Equal({"Ann"}, loUsers.Select(Function(r) r.CNAME))
        ' Two rows share the code CASHIER, and CLANG_ID "ID" selects only the one named Kasir.
        Dim loRoles = Stream(Of IOSM00100StreamingService, ComboBoxDTO)("OSM00100StreamingService", Function(c) c.GetCmbUserRoleList(), "CLANG_ID", "ID")
        Assert.Equal({"Kasir"}, loRoles.Select(Function(r) r.CNAME))
    End Sub

    <Fact>
    Public Sub VendorRecordIsAddedEditedAndDeletedAndTheServerTimeReadForAStoredCompany()
        ' getDateTimeServer at the end looks up this COMPANY row. OS-NONE has no such row and
        ' faults.
        Sql("INSERT INTO COMPANY (CCOMPANY_ID, CCOMPANY_NAME) VALUES ('OS7', 'Vendors Ltd')")
        Dim loClient = Client(Of IOSM00102Service)("OSM00102Service")
        Dim loVendor = New OSM00102DTO With {.CCOMPANY_ID = "OS7", .CPROPERTY_ID = "OSP1", .CVENDOR_ID = "V1", .CVENDOR_NAME = "Bakery", .LACTIVE = True}

        loClient.Svc_R_Save(loVendor, eCRUDMode.AddMode)
        loVendor.LACTIVE = False
        Assert.False(loClient.Svc_R_Save(loVendor, eCRUDMode.EditMode).LACTIVE)
        Assert.Equal("Bakery", loClient.Svc_R_GetRecord(loVendor).CVENDOR_NAME)
        loClient.Svc_R_Delete(loVendor)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loVendor)))

        ' The host runs on the same machine over loopback, so its time should fall within one
        ' minute either side of the test's clock.
        Assert.InRange(loClient.getDateTimeServer("OS7"), DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
        Assert.Contains("not found", Fault(Sub() loClient.getDateTimeServer("OS-NONE")))
    End Sub

    ''' <summary>Orders of V1 (and one of V2) at OS8 / OSP1, and V1's revenue share of 10%.</summary>
    Private Shared Sub SeedOrders(pcCompany As String)
        ' The orders are chosen so that each report filter drops one: O3 is OPEN, O5 falls in
        ' 202403, and O6 belongs to V2.
        Seed(pcCompany)
        Sql("INSERT INTO VENDOR_SETUP (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, NREVENUE_SHARE_PCT) VALUES (@C, 'OSP1', 'V1', 10)", New With {.C = pcCompany})
        Sql("INSERT INTO VENDOR_ORDER (CCOMPANY_ID, CPROPERTY_ID, CORDER_NO, CVENDOR_ID, CORDER_DATE, CTRANSACTION_STATUS, NAMOUNT) VALUES " &
            "(@C, 'OSP1', 'O1', 'V1', '20240115', 'CLOSED', 100), (@C, 'OSP1', 'O2', 'V1', '20240120', 'CLOSED', 200), " &
            "(@C, 'OSP1', 'O3', 'V1', '20240125', 'OPEN', 50), (@C, 'OSP1', 'O4', 'V1', '20240210', 'CLOSED', 40), " &
            "(@C, 'OSP1', 'O5', 'V1', '20240305', 'CLOSED', 999), (@C, 'OSP1', 'O6', 'V2', '20240115', 'CLOSED', 500)", New With {.C = pcCompany})
    End Sub

    <Fact>
    Public Sub OrderingReportListsTheVendorsOrdersOfThePeriodsAndStatus()
        SeedOrders("OS8")
        Const SVC = "OSR00100StreamingService"
        Assert.Equal("OSP1", Codes(Of IOSR00100StreamingService, OSR00100CommonDTO)(SVC, Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "OS8", "CUSER_LOGIN", "U1"))

        Dim loRows = Stream(Of IOSR00100StreamingService, OSR00100CommonDTO)(SVC, Function(c) c.getOrderingTransactionReport(), "CCOMPANY_ID", "OS8", "CPROPERTY_ID", "OSP1",
            "CVENDOR_ID", "V1", "CPERIOD_FROM", "202401", "CPERIOD_TO", "202402", "CTRANSACTION_STATUS", "CLOSED")
        ' With periods 202401 to 202402 and status CLOSED, O3 (open), O5 (March) and O6 (vendor
        ' V2) drop out, leaving O1, O2 and O4.
        Assert.Equal({"O1", "O2", "O4"}, loRows.Select(Function(r) r.CORDER_NO))
        ' The vendor name is not in VENDOR_ORDER, so it comes from the seeded VENDOR row.
        Assert.Equal("Bakery", loRows(0).CVENDOR_NAME)
    End Sub

    <Fact>
    Public Sub RevenueSharingReportTotalsTheClosedOrdersOfEachMonthAndTheShare()
        SeedOrders("OS9")
        Const SVC = "OSR00200StreamingService"
        Assert.Equal("OSP1", Codes(Of IOSR00200StreamingService, OSR00200CommonDTO)(SVC, Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "OS9", "CUSER_LOGIN", "U1"))

        Dim loRows = Stream(Of IOSR00200StreamingService, OSR00200CommonDTO)(SVC, Function(c) c.getRevenueSharingReport(), "CCOMPANY_ID", "OS9", "CPROPERTY_ID", "OSP1",
            "CVENDOR_ID", "V1", "CPERIOD_FROM", "202401", "CPERIOD_TO", "202402")
        ' Worked example: in 202401, V1's closed orders are O1 100 + O2 200 = 300, and the 10%
        ' share is 30 (O3 is open and excluded). In 202402, O4 gives 40 and a share of 4. O5 lies
        ' past CPERIOD_TO.
        Assert.Equal({"202401:300:30", "202402:40:4"}, loRows.Select(Function(r) $"{r.CPERIOD}:{r.NTOTAL_AMOUNT}:{r.NSHARE_AMOUNT}"))
    End Sub

End Class
