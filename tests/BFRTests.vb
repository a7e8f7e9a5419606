Imports System.ServiceModel.Channels
Imports BFR00100Common
Imports BFR00200Common
Imports BFR00300Common

''' <summary>The booking reports (BFR00100, BFR00200, BFR00300); each test uses its own property ids (BFRn).</summary>
Public Class BFRTests

    ''' <summary>
    ''' Flat name/value pairs shared by the report tests; the last key, CFACILITY_LIST, has no
    ''' value, so every caller must append the facility list first and only then any further pairs,
    ''' or every key after it shifts by one.
    ''' </summary>
    Private Shared ReadOnly maAll As String() = {"LALL_BOOKING_STATUS", "true", "LALL_PAYMENT_STATUS", "true", "CFACILITY_LIST"}

    ''' <summary>Venue F1/V1 of BFTTests, seen by user U1, with bookings "number date status" from 08:00 to 09:00.</summary>
    Private Shared Sub Bookings(pcProperty As String, ParamArray paBookings() As String)
        ' Each booking string is split on spaces into number, date and status, then widened to the
        ' five fields Venue expects, with every booking holding the 08:00-09:00 slot; a string
        ' with fewer than three parts throws when b(2) is read.
        BFTTests.Venue(pcProperty, paBookings.Select(Function(b) b.Split(" "c)).Select(Function(b) {b(0), b(1), "08:00", "09:00", b(2)}).ToArray())
        ' The property id also serves as company id; queries that pass CUSER_ID U1 depend on this
        ' row, and no row is added for any other user.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@P, 'U1', @P)", New With {.P = pcProperty})
    End Sub

    ''' <summary>
    ''' Context is passed as alternating key and value strings, so the array must have an even
    ''' length for the keys to line up.
    ''' </summary>
    Private Shared Function R1(poCall As Func(Of IBFR00100StreamingService, Message), ParamArray paContext() As String) As List(Of BFR00100CommonDTO)
        Return Stream(Of IBFR00100StreamingService, BFR00100CommonDTO)("BFR00100StreamingService", poCall, paContext)
    End Function

    Private Shared Function Monthly(pcProperty As String, ParamArray paContext() As String) As IEnumerable(Of String)
        ' Fixes the report to March 2026 for the given property, appends the caller's pairs, and
        ' keeps only booking numbers, so assertions check membership and order.
        Return R1(Function(c) c.printProcess(), {"CPROPERTY_ID", pcProperty, "CYEAR", "2026", "CMONTH", "3"}.Concat(paContext).ToArray()).Select(Function(r) r.CBOOKING_NO)
    End Function

    <Fact>
    Public Sub MonthlyReportListsTheMonthsBookingsInTheStatusesAsked()
        ' B3 falls in April and B4 is cancelled, so the two filters below can each be seen to drop
        ' them.
        Bookings("BFR1", "B1 20260301 OPEN", "B2 20260315 NEW", "B3 20260401 OPEN", "B4 20260302 CANCELLED")
        Sql("UPDATE BF_BOOKING SET LPAID = 1 WHERE CPROPERTY_ID = 'BFR1' AND CBOOKING_NO = 'B1'")
        ' With every status allowed, the expected order follows booking date: B1 (0301), B4
        ' (0302), B2 (0315); B3 is outside March.
        Assert.Equal({"B1", "B4", "B2"}, Monthly("BFR1", maAll.Concat({"F1", "CUSER_ID", "U1"}).ToArray()))
        ' B1 is open but paid after the update above, so open/new/unpaid leaves only the new,
        ' unpaid B2.
        Assert.Equal({"B2"}, Monthly("BFR1", "CFACILITY_LIST", "F1", "LOPEN", "true", "LNEW", "true", "LUNPAID", "true"))
        ' Open bookings with any payment status: B2 is new and B4 cancelled, leaving B1.
        Assert.Equal({"B1"}, Monthly("BFR1", "CFACILITY_LIST", "F1", "LOPEN", "true", "LALL_PAYMENT_STATUS", "true"))
    End Sub

    <Fact>
    Public Sub RangeReportListsTheBookingsOfTheDatesAndTenantStatusWithNames()
        Bookings("BFR2", "B1 20260301 OPEN", "B2 20260305 USED", "B3 20260310 OPEN", "B4 20260302 OPEN")
        ' Moving B4 to tenant T2 lets the tenant-status filter below drop it.
        Sql("UPDATE BF_BOOKING SET CTENANT_ID = 'T2' WHERE CPROPERTY_ID = 'BFR2' AND CBOOKING_NO = 'B4'")
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CTENANT_STATUS) VALUES ('BFR2', 'BFR2', 'T1', 'Ann', 'ACTIVE'), ('BFR2', 'BFR2', 'T2', 'Bob', 'INACTIVE')")
        ' Only USED gets a name under language BFR2, so only B2 carries a status name.
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFR2', 'BF_BOOKING_STATUS', 'USED', 'Used')")
        ' CLANG_ID reuses the property id so the code-list row above is the one matched.
        Dim laRange = maAll.Concat({"F1", "CUSER_ID", "U1", "CPROPERTY_ID", "BFR2", "CFROM_DATE", "20260301", "CTO_DATE", "20260305", "CLANG_ID", "BFR2"})
        Dim loReport = Function(paMore As String()) Stream(Of IBFR00200StreamingService, BFR00200CommonDTO)("BFR00200StreamingService", Function(c) c.getReport(), laRange.Concat(paMore).ToArray())

        ' Rows without a status name end in a space that Trim removes; the expected order B1, B4,
        ' B2 follows dates 0301, 0302, 0305, and B2 on 0305 shows the end date is included.
        Assert.Equal({"B1 Ann", "B4 Bob", "B2 Ann Used"}, loReport({}).Select(Function(r) $"{r.CBOOKING_NO} {r.CTENANT_NAME} {r.CSTATUS_NAME}".Trim()))
        ' T2 (Bob) is INACTIVE, so asking for ACTIVE tenants drops B4.
        Assert.Equal({"B1", "B2"}, loReport({"CTENANT_STATUS", "ACTIVE"}).Select(Function(r) r.CBOOKING_NO))
    End Sub

    <Fact>
    Public Sub FacilityReportListsTheBookingsHoldingVenuesOnTheDatesChosen()
        Bookings("BFR3", "B1 20260301 OPEN", "B2 20260301 CANCELLED", "B3 20260305 OPEN", "B4 20260310 USED")
        ' CDATES lists single dates, not a range: B3 on 0305 lies between them yet is absent
        ' below.
        Dim loRows = Stream(Of IBFR00300StreamingService, BFR00300CommonDTO)("BFR00300StreamingService", Function(c) c.getReport(),
                         "CPROPERTY_ID", "BFR3", "CDATES", "20260301,20260310", "CFACILITY_LIST", "F1", "CUSER_ID", "U1")
        ' B2 shares 0301 with B1 but is cancelled and does not appear.
        Assert.Equal({"B1 20260301 Court A", "B4 20260310 Court A"}, loRows.Select(Function(r) $"{r.CBOOKING_NO} {r.CBOOKING_DATE} {r.CVENUE_NAME}"))
    End Sub

    <Fact>
    Public Sub ReportPickListsAreReadForTheContext()
        ' With no booking strings this still creates F1, F2, the venue, its slots and the U1 link.
        Bookings("BFR4")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFR4', 'BFR4', 'Tower'), ('BFR4', 'BFR4B', 'Annex')")
        Assert.Equal({"BFR4 Tower"}, R1(Function(c) c.getProperty(), "CCOMPANY_ID", "BFR4", "CUSER_ID", "U1").Select(Function(r) $"{r.CPROPERTY_ID} {r.CPROPERTY_NAME}"))
        ' F2 is inserted inactive by Venue, and only F1 is returned.
        Assert.Equal({"F1"}, R1(Function(c) c.getFacilityList(), "CPROPERTY_ID", "BFR4").Select(Function(r) r.CFACILITY_CODE))
        ' This property list is read by company alone, so both properties appear even though U1 is
        ' linked only to BFR4.
        Assert.Equal({"BFR4", "BFR4B"}, Stream(Of IBFR00200StreamingService, BFR00200Common.ComboBoxDTO)("BFR00200StreamingService", Function(c) c.GetCmbProperty(),
                                            "CCOMPANY_ID", "BFR4").Select(Function(r) r.CCODE))
        ' With LACTIVE false the inactive F2 is listed next to F1.
        Assert.Equal({"F1", "F2"}, Stream(Of IBFR00200StreamingService, BFR00200CommonDTO)("BFR00200StreamingService", Function(c) c.getFacilityList(),
                                       "CPROPERTY_ID", "BFR4", "LACTIVE", "false").Select(Function(r) r.CFACILITY_CODE))
        ' Skip(1) drops the first entry, so only the entry after it is checked.
        Assert.Equal({"BFR4B"}, Stream(Of IBFR00300StreamingService, BFR00300Common.ComboBoxDTO)("BFR00300StreamingService", Function(c) c.GetCmbProperty(),
                                    "CCOMPANY_ID", "BFR4").Select(Function(r) r.CCODE).Skip(1))
        Assert.Equal({"F1"}, Stream(Of IBFR00300StreamingService, BFR00300CommonDTO)("BFR00300StreamingService", Function(c) c.getFacilityList(),
                                 "CPROPERTY_ID", "BFR4", "LACTIVE", "true").Select(Function(r) r.CFACILITY_CODE))
    End Sub

    <Fact>
    Public Sub ReportsShowOnlyTheFacilitiesListedOfAPropertyTheUserSees()
        Bookings("BFR5", "B1 20260301 OPEN")
        ' B2 is written directly on facility F2 with no tenant and no status.
        Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CBOOKING_DATE, CBOOKING_START_TIME, CBOOKING_END_TIME) " &
            "VALUES ('BFR5', 'B2', 'F2', 'V1', '20260301', '08:00', '09:00')")
        Assert.Equal({"B1", "B2"}, Monthly("BFR5", maAll.Concat({"F1,F2", "CUSER_ID", "U1"}).ToArray()))
        ' Without CUSER_ID, listing only F2 returns just B2.
        Assert.Equal({"B2"}, Monthly("BFR5", maAll.Concat({"F2"}).ToArray()))
        ' U2 has no USER_PROPERTY row, so nothing comes back even with both facilities listed.
        Assert.Empty(Monthly("BFR5", maAll.Concat({"F1,F2", "CUSER_ID", "U2"}).ToArray()))
    End Sub

End Class
