Imports System.ServiceModel.Channels
Imports PMI00100Common
Imports PMI00200Common
Imports PMI00200Common.DTO

Public Class PMTests

    ''' <summary>
    ''' This binds the PMI00100 streaming service name, so callers pass only the call and the
    ''' alternating key and value strings.
    ''' </summary>
    Private Shared Function In1(Of T)(poCall As Func(Of IPMI00100StreamingService, Message), ParamArray paContext() As String) As List(Of T)
        Return Stream(Of IPMI00100StreamingService, T)("PMI00100StreamingService", poCall, paContext)
    End Function

    ''' <summary>
    ''' This is the same binding as In1, for the PMI00200 streaming service.
    ''' </summary>
    Private Shared Function Out2(Of T)(poCall As Func(Of IPMI00200StreamingService, Message), ParamArray paContext() As String) As List(Of T)
        Return Stream(Of IPMI00200StreamingService, T)("PMI00200StreamingService", poCall, paContext)
    End Function

    Private Shared Function Refs(poRows As IEnumerable(Of PMPackageRow)) As String
        ' Only the text after the last hyphen is kept, so a reference such as "PM2-R1" built by
        ' Store compares as "R1" whatever the company code.
        Return String.Join(" ", poRows.Select(Function(r) r.CREFERENCE_NO.Split("-"c).Last()))
    End Function

    ''' <summary>Company c, its property cP seen by user U1, towers T1..T3, packages R1 (T1, 2 items), R2 (T2, picked up), R3 (T3).</summary>
    Private Shared Sub Store(c As String)
        ' Each fragment lacks its INSERT INTO prefix, which is added below. '#' stands for the
        ' company code everywhere, including the CLANG_ID of CODE_LIST, which is why calls pass
        ' the company code as the language. Only U1 (type A, group G1) and U2 (type B, group G2)
        ' have unit rows, and R3's unit U3 has none.
        For Each lcSql In {
            "PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('#', '#P', 'Park'), ('#', '#Q', 'Quay')",
            "USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('#', 'U1', '#P')",
            "BUILDING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CBUILDING_NAME) VALUES ('#', '#P', 'T1', 'North'), ('#', '#P', 'T2', 'South'), ('#', '#P', 'T3', 'East')",
            "UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_TYPE, CUNIT_GROUP) VALUES ('#', '#P', 'T1', 'F1', 'U1', 'A', 'G1'), ('#', '#P', 'T2', 'F2', 'U2', 'B', 'G2')",
            "PACKAGE (CCOMPANY_ID, CPROPERTY_ID, CREFERENCE_NO, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CLOBBY_ID, CCATEGORY_ID, CPOSITION_ID, CRECEIVE_DATE, CPICKUP_DATE, " &
            "CTRX_STATUS_CODE, LPACKED) VALUES ('#', '#P', '#-R1', 'T1', 'F1', 'U1', 'L1', 'C1', 'S1', '20240105', NULL, '10', 1), " &
            "('#', '#P', '#-R2', 'T2', 'F2', 'U2', 'L2', 'C2', 'S2', '20240110', '20240111', '30', 0), ('#', '#P', '#-R3', 'T3', 'F3', 'U3', 'L3', 'C2', 'S2', '20240201', NULL, '10', 0)",
            "PACKAGE_ITEM (CCOMPANY_ID, CPROPERTY_ID, CREFERENCE_NO, NITEM_NO, CDESCRIPTION) VALUES ('#', '#P', '#-R1', 1, 'Box'), ('#', '#P', '#-R1', 2, 'Letter')",
            "IMAGE_STORAGE (CSTORAGE_ID, OIMAGE) VALUES ('#-IMG', X'010203')",
            "CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('#', 'PACKAGE_CATEGORY', 'C1', 'Parcel'), ('#', 'PACKAGE_CATEGORY', 'C2', 'Food'), ('#', 'PACKAGE_POSITION', 'S1', 'Shelf')"}
            Sql("INSERT INTO " & lcSql.Replace("#", c))
        Next
    End Sub

    <Fact>
    Public Sub PackagesInPickLists()
        Store("PM1")
        ' U1 is linked to property P only, so Q is left out although it belongs to the same
        ' company.
        Assert.Equal({"PM1P"}, In1(Of PMI00100CommonDTO)(Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PM1", "CUSER_LOGIN", "U1").Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"North", "South", "East"}, In1(Of ComboBoxDTO)(Function(c) c.GetCmbTower(), "CPROPERTY_ID", "PM1P").Select(Function(r) r.CNAME))
        Assert.Equal({"Parcel", "Food"}, In1(Of ComboBoxDTO)(Function(c) c.GetCmbPackageCategory(), "CLANG_ID", "PM1").Select(Function(r) r.CNAME))
        ' S2 is used by packages but has no CODE_LIST row, so only S1 is offered.
        Assert.Equal({"S1"}, In1(Of ComboBoxDTO)(Function(c) c.GetCmbPackagePosition(), "CLANG_ID", "PM1").Select(Function(r) r.CCODE))
    End Sub

    <Fact>
    Public Sub PackagesInAreListedWithTheirItemsReportAndImage()
        Store("PM2")
        ' The filter covers towers T1 to T2 and January receive dates. R3 fails both, being in T3
        ' and received in February.
        Dim loRows = In1(Of PMI00100CommonDTO)(Function(c) c.GetGridHeaderList(), "CCOMPANY_ID", "PM2", "CPROPERTY_ID", "PM2P", "CFROM_TOWER", "T1", "CTO_TOWER", "T2",
                                               "LUSE_DATE", "True", "CFROM_DATE", "20240101", "CTO_DATE", "20240131")
        Assert.Equal("R1 R2", Refs(loRows))
        ' R1 has two PACKAGE_ITEM rows and R2 has none, so R2 is still listed, with a count of 0.
        Assert.Equal({2, 0}, loRows.Select(Function(r) r.NITEM_COUNT))
        Assert.Equal({"Box", "Letter"}, In1(Of PMI00100CommonDTO)(Function(c) c.GetGridDetailList(), "CREFERENCE_NO", "PM2-R1").Select(Function(r) r.CDESCRIPTION))
        ' Without other filters, the report returns all three packages, each with its building
        ' name.
        Assert.Equal({"North", "South", "East"}, In1(Of PMI00100CommonDTO)(Function(c) c.getPackageInReport(), "CCOMPANY_ID", "PM2", "CPROPERTY_ID", "PM2P").Select(Function(r) r.CBUILDING_NAME))
        ' The bytes written as X'010203' come back unchanged.
        Assert.Equal(New Byte() {1, 2, 3}, Client(Of IPMI00100Service)("PMI00100Service").GetImageFromStorage("PM2-IMG").OIMAGE)
    End Sub

    <Fact>
    Public Sub PackagesInFilterByPickUpDateAndStatusAndAMissingImageIsAnError()
        Store("PM3")
        ' With CDATE_OPTION PICKUP, the range applies to the pickup date. Only R2 has one,
        ' 20240111, which falls inside the range, while R1 and R3 hold NULL.
        Assert.Equal("R2", Refs(In1(Of PMI00100CommonDTO)(Function(c) c.GetGridHeaderList(), "CCOMPANY_ID", "PM3", "CPROPERTY_ID", "PM3P",
                                                         "LUSE_DATE", "True", "CDATE_OPTION", "PICKUP", "CFROM_DATE", "20240111", "CTO_DATE", "20240131")))
        ' R1 and R3 carry status 10, while R2 has 30.
        Assert.Equal("R1 R3", Refs(In1(Of PMI00100CommonDTO)(Function(c) c.getPackageInReport(), "CCOMPANY_ID", "PM3", "CPROPERTY_ID", "PM3P", "CTRX_STATUS_CODE", "10")))
        Assert.Contains("not found", Fault(Sub() Client(Of IPMI00100Service)("PMI00100Service").GetImageFromStorage("PM3-NONE")))
    End Sub

    <Fact>
    Public Sub PackagesOutAreListedWithTheirItemsReportImageAndPickLists()
        Store("PM4")
        ' With no filters, all three packages are listed.
        Assert.Equal("R1 R2 R3", Refs(Out2(Of PMI00200CommonDTO)(Function(c) c.GetGridHeaderList(), "CCOMPANY_ID", "PM4", "CPROPERTY_ID", "PM4P")))
        Assert.Equal({1, 2}, Out2(Of PMI00200CommonDTO)(Function(c) c.GetGridDetailList(), "CREFERENCE_NO", "PM4-R1").Select(Function(r) r.NITEM_NO))
        ' Only R2 is in the out report; it is the one package with a pickup date and status 30.
        Assert.Equal("R2", Refs(Out2(Of PMI00200CommonDTO)(Function(c) c.GetPackageOutReport(), "CCOMPANY_ID", "PM4", "CPROPERTY_ID", "PM4P")))
        Assert.Equal(New Byte() {1, 2, 3}, Client(Of IPMI00200Service)("PMI00200Service").GetImageFromStorage("PM4-IMG").OIMAGE)
        Assert.Equal({"PM4P"}, Out2(Of PMI00200CommonDTO)(Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PM4", "CUSER_LOGIN", "U1").Select(Function(r) r.CPROPERTY_ID))
        Assert.Equal({"T1", "T2", "T3"}, Out2(Of PMI00200ComboBoxDTO)(Function(c) c.GetCmbTower(), "CPROPERTY_ID", "PM4P").Select(Function(r) r.CCODE))
        Assert.Equal({"C1", "C2"}, Out2(Of PMI00200ComboBoxDTO)(Function(c) c.GetCmbPackageCategory(), "CLANG_ID", "PM4").Select(Function(r) r.CCODE))
        ' Only S1 has a name in CODE_LIST.
        Assert.Equal({"Shelf"}, Out2(Of PMI00200ComboBoxDTO)(Function(c) c.GetCmbPackagePosition(), "CLANG_ID", "PM4").Select(Function(r) r.CNAME))
    End Sub

    ''' <summary>
    ''' CTO_TYPE A gives R1 because U1 is the only type A unit. CUNIT_GROUP G2 narrows to R2 only
    ''' when LFILTER_CUNIT_GROUP is True, and on its own leaves all three. LPACKED True keeps R1,
    ''' the only packed package.
    ''' </summary>
    <Theory>
    <InlineData("R2", "CFROM_FLOOR", "F2", "CTO_FLOOR", "F2")>
    <InlineData("R2 R3", "CFROM_LOBBY", "L2", "", "")>
    <InlineData("R1", "CTO_TYPE", "A", "", "")>
    <InlineData("R2 R3", "CFROM_POSITION", "S2", "CTO_POSITION", "S2")>
    <InlineData("R1", "CFROM_CATEGORY", "C1", "CTO_CATEGORY", "C1")>
    <InlineData("R2", "LFILTER_CUNIT_GROUP", "True", "CUNIT_GROUP", "G2")>
    <InlineData("R1 R2 R3", "CUNIT_GROUP", "G2", "", "")>
    <InlineData("R1", "LPACKED", "True", "", "")>
    Public Sub PackagesOutFilterByFloorLobbyTypePositionCategoryUnitGroupAndPacked(pcExpected As String, pcKey1 As String, pcValue1 As String, pcKey2 As String, pcValue2 As String)
        ' The company code includes the filter keys, so each case seeds its own rows and never
        ' counts another case's packages.
        Dim c = "PM5" & pcKey1 & pcKey2
        Store(c)
        ' An empty second key becomes NONE so the strings stay in key and value pairs. The
        ' expected rows of single-filter cases follow from the first pair alone.
        Assert.Equal(pcExpected, Refs(Out2(Of PMI00200CommonDTO)(Function(s) s.GetGridHeaderList(), "CCOMPANY_ID", c, "CPROPERTY_ID", c & "P", pcKey1, pcValue1, If(pcKey2 = "", "NONE", pcKey2), pcValue2)))
    End Sub

    <Fact>
    Public Sub PackageSummaryCountsReceivedPickedUpAndWaitingPerTower()
        Store("PM6")
        ' For period 202401 and towers up to T2, T1 has R1 waiting, and T2 has R2 received and
        ' picked up. R3, in T3 and received in February, gives no row.
        Dim loRows = Stream(Of IPMR00100StreamingService, PMR00100Common.PMR00100CommonDTO)("PMR00100StreamingService", Function(c) c.getPackageSummaryReport(),
                                                                             "CCOMPANY_ID", "PM6", "CPROPERTY_ID", "PM6P", "CTO_TOWER", "T2", "CPERIOD", "202401")
        Assert.Equal({"T1 1 0 1", "T2 1 1 0"}, loRows.Select(Function(r) $"{r.CBUILDING_ID} {r.NRECEIVED} {r.NPICKED_UP} {r.NWAITING}"))
        Assert.Equal({"T1", "T2", "T3"}, Stream(Of IPMR00100StreamingService, PMR00100Common.ComboBoxDTO)("PMR00100StreamingService", Function(c) c.GetCmbTower(),
                                                                                                          "CPROPERTY_ID", "PM6P").Select(Function(r) r.CCODE))
        ' The pick list carries the name Park for the one property linked to U1.
        Assert.Equal({"Park"}, Stream(Of IPMR00100StreamingService, PMR00100Common.PMR00100CommonDTO)("PMR00100StreamingService", Function(c) c.GetCmbProperty(),
                                                                                        "CCOMPANY_ID", "PM6", "CUSER_LOGIN", "U1").Select(Function(r) r.CPROPERTY_NAME))
    End Sub

End Class
