Imports BFI00100Back
Imports BFI00100Common

''' <summary>The booking inquiry (BFI00100); each test uses its own property ids (BFIn).</summary>
Public Class BFITests

    ''' <summary>
    ''' Streams rows of BFI00100StreamingService as BFI00100CommonDTO, passing the name and value
    ''' pairs as its context.
    ''' </summary>
    Private Shared Function Inquiry(poCall As Func(Of IBFI00100StreamingService, System.ServiceModel.Channels.Message), ParamArray paContext() As String) As List(Of BFI00100CommonDTO)
        Return Stream(Of IBFI00100StreamingService, BFI00100CommonDTO)("BFI00100StreamingService", poCall, paContext)
    End Function

    <Fact>
    Public Sub InquiryListsTheBookingsOfTheFacilitiesDatesAndStatusesAsked()
        ' Five bookings for property BFI1, each given as number, date, start, end and status; B6
        ' is stored apart below under facility F2.
        BFTTests.Venue("BFI1", {"B1", "20260301", "08:00", "09:00", "OPEN"}, {"B2", "20260302", "08:00", "09:00", "USED"},
                       {"B3", "20260303", "08:00", "09:00", "EXPIRED"}, {"B4", "20260310", "08:00", "09:00", "OPEN"}, {"B5", "20260302", "09:00", "10:00", "NEW"})
        Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CBOOKING_DATE, CBOOKING_START_TIME, CBOOKING_END_TIME, CSTATUS) " &
            "VALUES ('BFI1', 'B6', 'F2', 'V1', '20260301', '08:00', '09:00', 'OPEN')")
        ' The date range runs from 20260301 to 20260305; each call below adds its own facility and
        ' status flags.
        Dim laRange = {"CPROPERTY_ID", "BFI1", "CFROM_DATE", "20260301", "CTO_DATE", "20260305", "CLANG_ID", "EN"}

        Dim loAll = Inquiry(Function(c) c.getBookingInquiryList(), laRange.Concat({"LALL_FACILITY", "true", "LOPEN_STATUS", "true", "LUSED_STATUS", "true",
                                                                                   "LEXPIRED_STATUS", "true"}).ToArray())
        ' B4 on 20260310 lies outside the range and B5 has status NEW, which no flag asks for; the
        ' rest come in date order, B1 and B6 both on 20260301 at 08:00, then B2 and B3.
        Assert.Equal({"B1", "B6", "B2", "B3"}, loAll.Select(Function(r) r.CBOOKING_NO))
        Dim loSome = Inquiry(Function(c) c.getBookingInquiryList(), laRange.Concat({"LALL_FACILITY", "false", "CFACILITY_CODE", "F1", "LOPEN_STATUS", "true",
                                                                                    "LEXPIRED_STATUS", "true"}).ToArray())
        ' Facility F1 alone drops B6 of F2, and without LUSED_STATUS the used B2 drops out,
        ' leaving the open B1 and the expired B3.
        Assert.Equal({"B1", "B3"}, loSome.Select(Function(r) r.CBOOKING_NO))
    End Sub

    <Fact>
    Public Sub InquiryShowsAVenuesMonthAHintAndOneBooking()
        BFTTests.Venue("BFI2", {"B1", "20260301", "08:00", "10:00", "OPEN"}, {"B2", "20260301", "10:00", "11:00", "OPEN"}, {"B3", "20260401", "08:00", "09:00", "OPEN"})
        ' March 2026 of venue V1, with the month sent as "03"; B3 on 20260401 falls outside it.
        Dim loMonth = Inquiry(Function(c) c.getViewList4(), "CPROPERTY_ID", "BFI2", "CFACILITY_CODE", "F1", "CVENUE_CODE", "V1", "CYEAR", "2026", "CMONTH", "03")
        ' Both March bookings are on 20260301, so the month holds one day with a count of 2.
        Assert.Equal({"20260301:2"}, loMonth.Select(Function(r) $"{r.CBOOKING_DATE}:{r.NBOOKING_COUNT}"))

        Dim loClient = Client(Of IBFI00100Service)("BFI00100Service")
        ' 09:30 falls inside B1's 08:00 to 10:00, so the hint names B1 and not B2, which starts at
        ' 10:00.
        Assert.Equal("B1", loClient.getHintInfo4(New BFI00100DTO With {.CPROPERTY_ID = "BFI2", .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1",
                                                                      .CBOOKING_DATE = "20260301", .CBOOKING_START_TIME = "09:30"}).CBOOKING_NO)
        Assert.Equal("10:00", loClient.Svc_R_GetRecord(New BFI00100DTO With {.CPROPERTY_ID = "BFI2", .CBOOKING_NO = "B2"}).CBOOKING_START_TIME)
        ' No booking B9 exists for BFI2, so a fault with "not found" is expected.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(New BFI00100DTO With {.CPROPERTY_ID = "BFI2", .CBOOKING_NO = "B9"})))
    End Sub

    <Fact>
    Public Sub InquiryPickListsAreReadForTheContext()
        BFTTests.Venue("BFI3")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFI3', 'BFI3', 'Tower')")
        Assert.Equal({"BFI3"}, Stream(Of IBFI00100StreamingService, ComboBoxDTO)("BFI00100StreamingService", Function(c) c.GetCmbProperty(),
                                   "CCOMPANY_ID", "BFI3").Select(Function(r) r.CCODE))
        ' The facility of the venue set up for BFI3 is expected to be named Court in language EN.
        Assert.Equal({"Court"}, Inquiry(Function(c) c.getCmbFacilityList4(), "CPROPERTY_ID", "BFI3", "CLANG_ID", "EN").Select(Function(r) r.CFACILITY_NAME))
        Assert.Equal({"V1"}, Inquiry(Function(c) c.getCmbVenueList4(), "CPROPERTY_ID", "BFI3", "CFACILITY_CODE", "F1", "CLANG_ID", "EN").Select(Function(r) r.CVENUE_CODE))
    End Sub

End Class
