Imports BFR00100Common
Imports BFR00200Common
Imports BFR00300Common

''' <summary>The booking reports (BFR00100, BFR00200, BFR00300); each test uses its own property ids (BFRn).</summary>
Public Class BFRTests

    Private Shared ReadOnly maAll As String() = {"CFACILITY_LIST", "F1", "LALL_BOOKING_STATUS", "true", "LALL_PAYMENT_STATUS", "true", "CUSER_ID", "U1"}

    ''' <summary>Venue F1/V1 of BFTTests with the bookings, seen by user U1; the bookings listed in pcPaid are paid.</summary>
    Private Shared Sub Bookings(pcProperty As String, pcPaid As String, ParamArray paBookings()() As String)
        BFTTests.Venue(pcProperty, paBookings)
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@P, 'U1', @P)", New With {.P = pcProperty})
        Sql("UPDATE BF_BOOKING SET LPAID = 1 WHERE CPROPERTY_ID = @P AND instr(@N, CBOOKING_NO) > 0", New With {.P = pcProperty, .N = pcPaid})
    End Sub

    Private Shared Function Monthly(ParamArray paContext() As String) As IEnumerable(Of String)
        Return Stream(Of IBFR00100StreamingService, BFR00100CommonDTO)("BFR00100StreamingService", Function(c) c.printProcess(),
                                                                       paContext).Select(Function(r) r.CBOOKING_NO)
    End Function

    <Fact>
    Public Sub MonthlyReportListsTheMonthsBookingsInTheStatusesAsked()
        Bookings("BFR1", "B1", {"B1", "20260301", "08:00", "09:00", "OPEN"}, {"B2", "20260315", "08:00", "09:00", "NEW"},
                 {"B3", "20260401", "08:00", "09:00", "OPEN"}, {"B4", "20260302", "08:00", "09:00", "CANCELLED"})
        Dim laMonth = {"CPROPERTY_ID", "BFR1", "CYEAR", "2026", "CMONTH", "3"}

        Assert.Equal({"B1", "B4", "B2"}, Monthly(laMonth.Concat(maAll).ToArray()))
        Assert.Equal({"B2"}, Monthly(laMonth.Concat({"CFACILITY_LIST", "F1", "LOPEN", "true", "LNEW", "true", "LUNPAID", "true"}).ToArray()))
        Assert.Equal({"B1"}, Monthly(laMonth.Concat({"CFACILITY_LIST", "F1", "LOPEN", "true", "LALL_PAYMENT_STATUS", "true"}).ToArray()))
    End Sub

    <Fact>
    Public Sub RangeReportListsTheBookingsOfTheDatesAndTenantStatusWithNames()
        Bookings("BFR2", "", {"B1", "20260301", "08:00", "09:00", "OPEN"}, {"B2", "20260305", "08:00", "09:00", "USED"}, {"B3", "20260310", "08:00", "09:00", "OPEN"})
        Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CTENANT_ID, CBOOKING_DATE, CBOOKING_START_TIME, CBOOKING_END_TIME, CSTATUS) " &
            "VALUES ('BFR2', 'B4', 'F1', 'V1', 'T2', '20260302', '08:00', '09:00', 'OPEN')")
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CTENANT_STATUS) VALUES ('BFR2', 'BFR2', 'T1', 'Ann', 'ACTIVE'), ('BFR2', 'BFR2', 'T2', 'Bob', 'INACTIVE')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFR2', 'BF_BOOKING_STATUS', 'USED', 'Used')")
        Dim laRange = maAll.Concat({"CPROPERTY_ID", "BFR2", "CFROM_DATE", "20260301", "CTO_DATE", "20260305", "CLANG_ID", "BFR2"}).ToArray()

        Dim loAll = Stream(Of IBFR00200StreamingService, BFR00200CommonDTO)("BFR00200StreamingService", Function(c) c.getReport(), laRange)
        Assert.Equal({"B1 Ann", "B4 Bob", "B2 Ann"}, loAll.Select(Function(r) $"{r.CBOOKING_NO} {r.CTENANT_NAME}"))
        Assert.Equal("Used", loAll.Last().CSTATUS_NAME)
        Dim loActive = Stream(Of IBFR00200StreamingService, BFR00200CommonDTO)("BFR00200StreamingService", Function(c) c.getReport(),
                                                                               laRange.Concat({"CTENANT_STATUS", "ACTIVE"}).ToArray())
        Assert.Equal({"B1", "B2"}, loActive.Select(Function(r) r.CBOOKING_NO))
    End Sub

    <Fact>
    Public Sub FacilityReportListsTheBookingsHoldingVenuesOnTheDatesChosen()
        Bookings("BFR3", "", {"B1", "20260301", "08:00", "09:00", "OPEN"}, {"B2", "20260301", "09:00", "10:00", "CANCELLED"},
                 {"B3", "20260305", "08:00", "09:00", "OPEN"}, {"B4", "20260310", "10:00", "11:00", "USED"})
        Dim loRows = Stream(Of IBFR00300StreamingService, BFR00300CommonDTO)("BFR00300StreamingService", Function(c) c.getReport(),
                         "CPROPERTY_ID", "BFR3", "CDATES", "20260301,20260310", "CFACILITY_LIST", "F1", "CUSER_ID", "U1", "CLANG_ID", "EN")
        Assert.Equal({"B1 20260301 08:00 Court A", "B4 20260310 10:00 Court A"},
                     loRows.Select(Function(r) $"{r.CBOOKING_NO} {r.CBOOKING_DATE} {r.CBOOKING_START_TIME} {r.CVENUE_NAME}"))
    End Sub

    <Fact>
    Public Sub ReportPickListsAreReadForTheContext()
        Bookings("BFR4", "")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFR4', 'BFR4', 'Tower'), ('BFR4', 'BFR4B', 'Annex')")
        Assert.Equal({"BFR4 Tower"}, Stream(Of IBFR00100StreamingService, BFR00100CommonDTO)("BFR00100StreamingService", Function(c) c.getProperty(),
                                         "CCOMPANY_ID", "BFR4", "CUSER_ID", "U1").Select(Function(r) $"{r.CPROPERTY_ID} {r.CPROPERTY_NAME}"))
        Assert.Equal({"F1"}, Stream(Of IBFR00100StreamingService, BFR00100CommonDTO)("BFR00100StreamingService", Function(c) c.getFacilityList(),
                                 "CPROPERTY_ID", "BFR4", "CCULTURE_ID", "EN").Select(Function(r) r.CFACILITY_CODE))
        Assert.Equal({"BFR4", "BFR4B"}, Stream(Of IBFR00200StreamingService, BFR00200Common.ComboBoxDTO)("BFR00200StreamingService", Function(c) c.GetCmbProperty(),
                                            "CCOMPANY_ID", "BFR4").Select(Function(r) r.CCODE))
        Assert.Equal({"Court", "Closed"}, Stream(Of IBFR00200StreamingService, BFR00200CommonDTO)("BFR00200StreamingService", Function(c) c.getFacilityList(),
                                              "CPROPERTY_ID", "BFR4", "LACTIVE", "false").Select(Function(r) r.CFACILITY_NAME))
        Assert.Equal({"BFR4"}, Stream(Of IBFR00300StreamingService, BFR00300Common.ComboBoxDTO)("BFR00300StreamingService", Function(c) c.GetCmbProperty(),
                                   "CCOMPANY_ID", "BFR4", "CUSER_ID", "U1").Select(Function(r) r.CCODE))
        Assert.Equal({"F1"}, Stream(Of IBFR00300StreamingService, BFR00300CommonDTO)("BFR00300StreamingService", Function(c) c.getFacilityList(),
                                 "CPROPERTY_ID", "BFR4", "LACTIVE", "true").Select(Function(r) r.CFACILITY_CODE))
    End Sub

    <Fact>
    Public Sub ReportsShowOnlyTheFacilitiesListedOfAPropertyTheUserSees()
        Bookings("BFR5", "", {"B1", "20260301", "08:00", "09:00", "OPEN"})
        Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CBOOKING_DATE, CBOOKING_START_TIME, CBOOKING_END_TIME) " &
            "VALUES ('BFR5', 'B2', 'F2', 'V1', '20260301', '08:00', '09:00')")
        Dim laMonth = {"CPROPERTY_ID", "BFR5", "CYEAR", "2026", "CMONTH", "03", "LALL_BOOKING_STATUS", "true", "LALL_PAYMENT_STATUS", "true"}

        Assert.Equal({"B1", "B2"}, Monthly(laMonth.Concat({"CFACILITY_LIST", "F1,F2", "CUSER_ID", "U1"}).ToArray()))
        Assert.Equal({"B2"}, Monthly(laMonth.Concat({"CFACILITY_LIST", "F2"}).ToArray()))
        Assert.Empty(Monthly(laMonth.Concat({"CFACILITY_LIST", "F1,F2", "CUSER_ID", "U2"}).ToArray()))
    End Sub

End Class
