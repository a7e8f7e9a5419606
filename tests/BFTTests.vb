Imports System.ServiceModel.Channels
Imports BFT00100Back
Imports BFT00100Common

''' <summary>Bookings (BFT00100 calendar, BFT00103 entry) and venue maintenance (BFT00200); each test uses its own property ids (BFTn).</summary>
Public Class BFTTests

    ''' <summary>Facility F1 with venue V1, its slots 08:00-11:00 by the hour and its bookings: (number, date, start, end, status).</summary>
    Friend Shared Sub Venue(pcProperty As String, ParamArray paBookings()() As String)
        ' F1 is active and F2 inactive; several pick-list tests expect F2 to be left out when
        ' active facilities are asked for.
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, LACTIVE) VALUES (@P, 'F1', 'Court', 1), (@P, 'F2', 'Closed', 0)", New With {.P = pcProperty})
        Sql("INSERT INTO BF_VENUE (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CVENUE_NAME, LACTIVE) VALUES (@P, 'F1', 'V1', 'Court A', 1)", New With {.P = pcProperty})
        ' Three one-hour slots; day views below expect exactly one row per slot.
        Sql("INSERT INTO BF_VENUE_SLOT (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CSTART_TIME, CEND_TIME) VALUES " &
            "(@P, 'F1', 'V1', '08:00', '09:00'), (@P, 'F1', 'V1', '09:00', '10:00'), (@P, 'F1', 'V1', '10:00', '11:00')", New With {.P = pcProperty})
        ' Each booking array must hold number, date, start, end and status in that order; every
        ' booking goes on F1/V1 for tenant T1.
        For Each laBooking In paBookings
            Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CTENANT_ID, CBOOKING_DATE, CBOOKING_START_TIME, " &
                "CBOOKING_END_TIME, CSTATUS) VALUES (@P, @N, 'F1', 'V1', 'T1', @D, @S, @E, @ST)",
                New With {.P = pcProperty, .N = laBooking(0), .D = laBooking(1), .S = laBooking(2), .E = laBooking(3), .ST = laBooking(4)})
        Next
    End Sub

    Private Shared Function Calendar(poCall As Func(Of IBFT00100StreamingService, Message), ParamArray paContext() As String) As List(Of BFT00100CommonDTO)
        Return Stream(Of IBFT00100StreamingService, BFT00100CommonDTO)("BFT00100StreamingService", poCall, paContext)
    End Function

    Private Shared Function Booking(pcProperty As String, pcNo As String, pcDate As String, pcStart As String, pcEnd As String) As BFT00103DTO
        ' Status, payment and fee fields stay unset, so the values the tests read back come from
        ' the service.
        Return New BFT00103DTO With {.CPROPERTY_ID = pcProperty, .CBOOKING_NO = pcNo, .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1", .CTENANT_ID = "T1",
                                     .CBOOKING_DATE = pcDate, .CBOOKING_START_TIME = pcStart, .CBOOKING_END_TIME = pcEnd}
    End Function

    <Fact>
    Public Sub CalendarShowsAVenuesMonthItsSlotsOfADayAndWhoHoldsThem()
        ' B1 spans two slots, B2 is cancelled at 10:00, and B3 is on the next day.
        Venue("BFT1", {"B1", "20260301", "08:00", "10:00", "OPEN"}, {"B2", "20260301", "10:00", "11:00", "CANCELLED"}, {"B3", "20260302", "09:00", "10:00", "NEW"})
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME) VALUES ('BFT1', 'BFT1', 'T1', 'Ann')")
        Dim laVenue = {"CPROPERTY_ID", "BFT1", "CFACILITY_CODE", "F1", "CVENUE_CODE", "V1"}

        Dim loMonth = Calendar(Function(c) c.getViewList4(), laVenue.Concat({"CYEAR", "2026", "CMONTH", "3"}).ToArray())
        ' 0301 counts 1 because the cancelled B2 is not counted; 0302 counts B3.
        Assert.Equal({"20260301:1", "20260302:1"}, loMonth.Select(Function(r) $"{r.CBOOKING_DATE}:{r.NBOOKING_COUNT}"))
        ' B9 is a number not stored, so no booking is treated as the caller's own.
        Dim loDay = Calendar(Function(c) c.getCurrentTimeList(), laVenue.Concat({"CBOOKING_DATE", "20260301", "CBOOKING_NO", "B9"}).ToArray())
        ' B1 from 08:00 to 10:00 fills both the 08:00 and 09:00 slots; the 10:00 slot shows no
        ' number because B2 is cancelled, leaving a trailing space.
        Assert.Equal({"08:00 B1", "09:00 B1", "10:00 "}, loDay.Select(Function(r) $"{r.CBOOKING_START_TIME} {r.CBOOKING_NO}"))
        Assert.Equal({False, False, True}, loDay.Select(Function(r) r.LAVAILABLE))
        ' Passing B1 as the caller's own booking frees its slots, so all three rows are available.
        Dim loOwn = Calendar(Function(c) c.getCurrentTimeList(), laVenue.Concat({"CBOOKING_DATE", "20260301", "CBOOKING_NO", "B1"}).ToArray())
        Assert.True(loOwn.All(Function(r) r.LAVAILABLE))
        ' CSELECTED_TIME is a comma-separated list of slot starts; each comes back with that
        ' slot's end.
        Dim loDetail = Calendar(Function(c) c.getBookFacilityDetailList(), laVenue.Concat({"CBOOKING_DATE", "20260301", "CSELECTED_TIME", "09:00,10:00"}).ToArray())
        Assert.Equal({"09:00-10:00", "10:00-11:00"}, loDetail.Select(Function(r) $"{r.CBOOKING_START_TIME}-{r.CBOOKING_END_TIME}"))

        Dim loClient = Client(Of IBFT00100Service)("BFT00100Service")
        ' 09:00 lies inside B1's 08:00-10:00, so the hint finds B1 though its start differs.
        Dim loHint = loClient.getHintInfo4(New BFT00100DTO With {.CPROPERTY_ID = "BFT1", .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1",
                                                                 .CBOOKING_DATE = "20260301", .CBOOKING_START_TIME = "09:00"})
        Assert.Equal({"B1", "Ann", "Court A"}, {loHint.CBOOKING_NO, loHint.CTENANT_NAME, loHint.CVENUE_NAME})
        ' At 10:00 only the cancelled B2 is stored, so the hint lookup faults.
        Assert.Contains("not found", Fault(Sub() loClient.getHintInfo4(New BFT00100DTO With {.CPROPERTY_ID = "BFT1", .CFACILITY_CODE = "F1",
                                                                       .CVENUE_CODE = "V1", .CBOOKING_DATE = "20260301", .CBOOKING_START_TIME = "10:00"})))
    End Sub

    <Fact>
    Public Sub BookingIsListedReadAndRapidlyCancelledOnce()
        Venue("BFT2", {"B1", "20260301", "08:00", "09:00", "OPEN"}, {"B2", "20260301", "09:00", "10:00", "USED"})
        ' A name for CANCELLED under language BFT2 lets the read below check CSTATUS_NAME.
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFT2', 'BF_BOOKING_STATUS', 'CANCELLED', 'Cancelled')")
        Dim loClient = Client(Of IBFT00100Service)("BFT00100Service")

        loClient.doRapidCancel(New BFT00100DTO With {.CPROPERTY_ID = "BFT2", .CBOOKING_NO = "B1"})
        Dim loRecord = loClient.Svc_R_GetRecord(New BFT00100DTO With {.CPROPERTY_ID = "BFT2", .CBOOKING_NO = "B1", .CLANG_ID = "BFT2"})
        ' The facility name Court comes from F1 as Venue inserts it.
        Assert.Equal({"CANCELLED", "Cancelled", "Court"}, {loRecord.CSTATUS, loRecord.CSTATUS_NAME, loRecord.CFACILITY_NAME})
        Dim loList = Calendar(Function(c) c.getBookingList(), "CPROPERTY_ID", "BFT2", "CPROGRAM_ID", "BFT00100", "CLANG_ID", "BFT2")
        ' The cancelled B1 stays in the list alongside B2.
        Assert.Equal({"B1 CANCELLED", "B2 USED"}, loList.Select(Function(r) $"{r.CBOOKING_NO} {r.CSTATUS}"))

        ' B1 is now CANCELLED, so a second rapid cancel is refused.
        Assert.Contains("Only a new or open", Fault(Sub() loClient.doRapidCancel(New BFT00100DTO With {.CPROPERTY_ID = "BFT2", .CBOOKING_NO = "B1"})))
        ' B2 is USED, which is also refused.
        Assert.Contains("Only a new or open", Fault(Sub() loClient.doRapidCancel(New BFT00100DTO With {.CPROPERTY_ID = "BFT2", .CBOOKING_NO = "B2"})))
        ' B9 was never stored.
        Assert.Contains("not found", Fault(Sub() loClient.doRapidCancel(New BFT00100DTO With {.CPROPERTY_ID = "BFT2", .CBOOKING_NO = "B9"})))
    End Sub

    <Fact>
    Public Sub CalendarPickListsAreReadForTheContext()
        Venue("BFT3")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFT3', 'BFT3', 'Tower'), ('BFT3', 'BFT3X', 'Mall')")
        ' U1 is linked only to BFT3, so the user-filtered property list shows Tower alone.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BFT3', 'U1', 'BFT3')")
        ' T2 belongs to BFT3X and is left out of the BFT3 tenant list below.
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME) VALUES ('BFT3', 'BFT3', 'T1', 'Ann'), ('BFT3', 'BFT3X', 'T2', 'Bob')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFT3', 'BF_PAYMENT_METHOD', 'CASH', 'Cash')")

        Assert.Equal({"Tower"}, Stream(Of IBFT00100StreamingService, ComboBoxDTO)("BFT00100StreamingService", Function(c) c.GetCmbProperty(),
                                    "CCOMPANY_ID", "BFT3", "CUSER_ID", "U1").Select(Function(r) r.CNAME))
        ' Only the active F1 is offered; F2 is inactive.
        Assert.Equal({"F1"}, Calendar(Function(c) c.getCmbFacilityList4(), "CPROPERTY_ID", "BFT3", "CLANG_ID", "EN").Select(Function(r) r.CFACILITY_CODE))
        Assert.Equal({"Court A"}, Calendar(Function(c) c.getCmbVenueList4(), "CPROPERTY_ID", "BFT3", "CFACILITY_CODE", "F1", "CLANG_ID", "EN").Select(Function(r) r.CVENUE_NAME))
        Assert.Equal({"Ann"}, Calendar(Function(c) c.getTenantList(), "CPROPERTY_ID", "BFT3").Select(Function(r) r.CTENANT_NAME))
        ' Payment types are read by language, so CLANG_ID must match the code-list row above.
        Assert.Equal({"CASH"}, Stream(Of IBFT00100StreamingService, ComboBoxDTO)("BFT00100StreamingService", Function(c) c.getPaymentTypeList(),
                                     "CLANG_ID", "BFT3").Select(Function(r) r.CCODE))
    End Sub

    <Fact>
    Public Sub BookingIsNumberedAddedEditedReadAndDeleted()
        Venue("BFT4", {"BK000007", "20260301", "08:00", "09:00", "OPEN"})
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")
        ' With BK000007 stored, the test expects the next number BK000008; 09:00-11:00 does not
        ' overlap the stored 08:00-09:00.
        Dim loBooking = Booking("BFT4", loClient.getDefaultBookingNo(New BFT00103DTO With {.CPROPERTY_ID = "BFT4"}), "20260301", "09:00", "11:00")
        Assert.Equal("BK000008", loBooking.CBOOKING_NO)

        ' Status was left empty on the DTO, yet the added record comes back NEW.
        Assert.Equal("NEW", loClient.Svc_R_Save(loBooking, eCRUDMode.AddMode).CSTATUS)
        loBooking.CPAYMENT_TYPE = "CASH"
        Assert.Equal("CASH", loClient.Svc_R_Save(loBooking, eCRUDMode.EditMode).CPAYMENT_TYPE)
        ' Setting a payment type by editing does not mark the booking paid.
        Assert.False(loClient.Svc_R_GetRecord(loBooking).LPAID)
        loClient.Svc_R_Delete(loBooking)
        ' After delete, reading the same key faults.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loBooking)))
    End Sub

    <Fact>
    Public Sub BookingIsRefusedATakenTimeOrAnExistingNumber()
        ' B1 holds 09:00-10:00 open; B2 at 08:00 is cancelled.
        Venue("BFT5", {"B1", "20260301", "09:00", "10:00", "OPEN"}, {"B2", "20260301", "08:00", "09:00", "CANCELLED"})
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")

        ' 08:00-10:00 overlaps the open B1 at 09:00-10:00.
        Assert.Contains("already booked", Fault(Sub() loClient.Svc_R_Save(Booking("BFT5", "B3", "20260301", "08:00", "10:00"), eCRUDMode.AddMode)))
        ' The number B2 is still stored, though cancelled, so adding it again is refused.
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(Booking("BFT5", "B2", "20260301", "08:00", "09:00"), eCRUDMode.AddMode)))
        ' Editing a number that was never stored faults.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(Booking("BFT5", "B9", "20260302", "08:00", "09:00"), eCRUDMode.EditMode)))
    End Sub

    <Fact>
    Public Sub FeeAndVatAreComputedFromTheStoredFeeSlotsAndPropertyVat()
        Venue("BFT6")
        Sql("INSERT INTO BF_BOOKING_FEE (CPROPERTY_ID, CFACILITY_CODE, CFEE_TYPE, NFEE_AMOUNT) VALUES ('BFT6', 'F1', 'HOUR', 50)")
        Sql("INSERT INTO BF_PARAMETER (CPROPERTY_ID, NVAT_PERCENTAGE) VALUES ('BFT6', 11)")
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")
        Dim loBooking = Booking("BFT6", "B1", "20260301", "08:00", "10:00")
        loBooking.CFEE_TYPE = "HOUR"

        ' 08:00-10:00 is two hours at 50: fee 100, VAT 11% is 11, total 111.
        Dim loFee = loClient.getDefaultFeeVATAmount(loBooking)
        Assert.Equal({100D, 11D, 111D}, {loFee.NBOOKING_FEE, loFee.NVAT_AMOUNT, loFee.NTOTAL_AMOUNT})
        loBooking.CBOOKING_END_TIME = "09:00"
        loFee = loClient.getDefaultFeeVATAmount(loBooking)
        ' One hour: fee 50, VAT 5.5, total 55.5.
        Assert.Equal({50D, 5.5D, 55.5D}, {loFee.NBOOKING_FEE, loFee.NVAT_AMOUNT, loFee.NTOTAL_AMOUNT})
        Sql("UPDATE BF_VENUE SET LFREE_FACILITY = 1 WHERE CPROPERTY_ID = 'BFT6'")
        ' With LFREE_FACILITY set on the venue, the total drops to 0.
        Assert.Equal(0D, loClient.getDefaultFeeVATAmount(loBooking).NTOTAL_AMOUNT)
        loBooking.CVENUE_CODE = "V9"
        ' V9 is not a stored venue, so the fee lookup faults.
        Assert.Contains("not found", Fault(Sub() loClient.getDefaultFeeVATAmount(loBooking)))
    End Sub

    <Fact>
    Public Sub BookingIsPaidRescheduledAndCancelledFromTheStatusesThatAllowIt()
        Venue("BFT7", {"B1", "20260301", "08:00", "09:00", "NEW"}, {"B2", "20260301", "10:00", "11:00", "OPEN"})
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")
        Dim loBooking = Booking("BFT7", "B1", "20260301", "08:00", "09:00")
        loBooking.CPAYMENT_TYPE = "CASH"

        ' Confirms payment on B1 while it is still NEW.
        loClient.doConfirmPaymentProcess(loBooking)
        ' A second confirm is refused, as B1 is no longer new.
        Assert.Contains("Only a new booking", Fault(Sub() loClient.doConfirmPaymentProcess(loBooking)))
        loBooking.CBOOKING_START_TIME = "10:00" : loBooking.CBOOKING_END_TIME = "11:00"
        ' 10:00-11:00 on 0301 is held by B2.
        Assert.Contains("already booked", Fault(Sub() loClient.doRescheduleBookingProcess(loBooking)))
        loBooking.CBOOKING_DATE = "20260302"
        loClient.doRescheduleBookingProcess(loBooking)
        Dim loStored = loClient.Svc_R_GetRecord(loBooking)
        ' After confirming, the status reads OPEN, CASH is kept, and the date and time carry the
        ' move.
        Assert.Equal({"OPEN", "CASH", "20260302", "10:00"}, {loStored.CSTATUS, loStored.CPAYMENT_TYPE, loStored.CBOOKING_DATE, loStored.CBOOKING_START_TIME})
        Assert.True(loStored.LPAID)

        loClient.doCancelBookingProcess(loBooking)
        ' Once cancelled, neither another cancel nor a reschedule is allowed.
        Assert.Contains("Only a new or open", Fault(Sub() loClient.doCancelBookingProcess(loBooking)))
        Assert.Contains("Only a new or open", Fault(Sub() loClient.doRescheduleBookingProcess(loBooking)))
    End Sub

    <Fact>
    Public Sub RescheduleSentWithoutTheVenueIsRefusedATimeTheStoredVenueHolds()
        Venue("BFT12", {"B1", "20260301", "08:00", "09:00", "NEW"}, {"B2", "20260301", "10:00", "11:00", "OPEN"})
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")
        ' The DTO carries no facility or venue code.
        Dim loMove = New BFT00103DTO With {.CPROPERTY_ID = "BFT12", .CBOOKING_NO = "B1", .CBOOKING_DATE = "20260301",
                                           .CBOOKING_START_TIME = "10:00", .CBOOKING_END_TIME = "11:00"}

        ' The clash is still found against the stored V1, where B2 holds 10:00-11:00.
        Assert.Contains("already booked", Fault(Sub() loClient.doRescheduleBookingProcess(loMove)))
        ' After the refusal the stored start is unchanged.
        Assert.Equal("08:00", loClient.Svc_R_GetRecord(loMove).CBOOKING_START_TIME)
    End Sub

    <Fact>
    Public Sub PaymentGatewayConfigurationIsTheActiveOneThePropertyNames()
        ' BF_PARAMETER names PG2 for BFT8 and PG1 for BFT8X.
        Sql("INSERT INTO BF_PARAMETER (CPROPERTY_ID, CPAYMENT_GATEWAY) VALUES ('BFT8', 'PG2'), ('BFT8X', 'PG1')")
        ' BFT8 has both PG1 and PG2 active; BFT8X's PG1 row is inactive.
        Sql("INSERT INTO BF_PAYMENT_GATEWAY_CONFIG (CPROPERTY_ID, CPAYMENT_GATEWAY, CMERCHANT_ID, NVA_EXPIRED_TIME, LACTIVE) VALUES " &
            "('BFT8', 'PG1', 'M-1', 1, 1), ('BFT8', 'PG2', 'M-2', 24, 1), ('BFT8X', 'PG1', 'M-3', 2, 0)")
        Dim loClient = Client(Of IBFT00103Service)("BFT00103Service")

        ' PG2 is returned because the property names it, though PG1 is also active.
        Dim loConfig = loClient.GetPropertyConfigJokul("BFT8")
        ' The expiry time is converted with CStr so all three values compare as strings.
        Assert.Equal({"PG2", "M-2", "24"}, {loConfig.CPAYMENT_GATEWAY, loConfig.CMERCHANT_ID, CStr(loConfig.NVA_EXPIRED_TIME)})
        ' The gateway named for BFT8X is inactive, so the lookup faults.
        Assert.Contains("not found", Fault(Sub() loClient.GetPropertyConfigJokul("BFT8X")))
    End Sub

    Private Shared Function Request(pcProperty As String, pcRefNo As String) As BFT00200Back.BFT00200DTO
        ' A maintenance request on F1/V1 for department ENG, 0301 to 0305, by user U1.
        Return New BFT00200Back.BFT00200DTO With {.CPROPERTY_ID = pcProperty, .CREF_NO = pcRefNo, .CDEPT_CODE = "ENG", .CFACILITY_CODE = "F1",
                                                  .CVENUE_CODE = "V1", .CSTART_DATE = "20260301", .CEND_DATE = "20260305", .CUSER_ID = "U1"}
    End Function

    <Fact>
    Public Sub MaintenanceRequestIsNumberedSavedListedAndDeleted()
        Venue("BFT9")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFT9', 'BFT9', 'Tower')")
        Sql("INSERT INTO DEPARTMENT (CCOMPANY_ID, CDEPT_CODE, CDEPT_NAME) VALUES ('BFT9', 'ENG', 'Engineering')")
        ' VM000002 exists for user U2 and sets the base for the next number.
        Sql("INSERT INTO BF_VENUE_MAINTENANCE (CPROPERTY_ID, CREF_NO, CUSER_ID) VALUES ('BFT9', 'VM000002', 'U2')")
        Dim loClient = Client(Of IBFT00200Service)("BFT00200Service")
        ' With VM000002 stored, the next number expected is VM000003.
        Dim loRequest = Request("BFT9", loClient.getDefaultRefNo(New BFT00200Back.BFT00200DTO With {.CPROPERTY_ID = "BFT9"}))
        Assert.Equal("VM000003", loRequest.CREF_NO)

        Dim loSaved = loClient.Svc_R_Save(loRequest, eCRUDMode.AddMode)
        ' A new request is saved as DRAFT, with department and venue names filled in on return.
        Assert.Equal({"DRAFT", "Engineering", "Court A"}, {loSaved.CSTATUS, loSaved.CDEPT_NAME, loSaved.CVENUE_NAME})
        loRequest.CDESCRIPTION = "Repaint"
        Assert.Equal("Repaint", loClient.Svc_R_Save(loRequest, eCRUDMode.EditMode).CDESCRIPTION)
        Dim loList = Stream(Of IBFT00200StreamingService, BFT00200Common.BFT00200CommonDTO)("BFT00200StreamingService", Function(c) c.getMaintainVenueList(),
                                                                                            "CPROPERTY_ID", "BFT9", "CUSER_ID", "U1")
        ' VM000002, stored for U2, is not listed for U1.
        Assert.Equal({"VM000003"}, loList.Select(Function(r) r.CREF_NO))
        loClient.Svc_R_Delete(loRequest)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loRequest)))
    End Sub

    <Fact>
    Public Sub MaintenanceRequestIsSubmittedAndRedraftedFromTheStatusesThatAllowIt()
        ' No venue or department rows are set up for BFT10; saving still succeeds.
        Dim loClient = Client(Of IBFT00200Service)("BFT00200Service")
        Dim loRequest = Request("BFT10", "VM000001")
        loClient.Svc_R_Save(loRequest, eCRUDMode.AddMode)

        ' A draft cannot be redrafted.
        Assert.Contains("Only a submitted", Fault(Sub() loClient.doRedraftProcess(loRequest)))
        loClient.doSubmitProcess(loRequest)
        Assert.Equal("SUBMITTED", loClient.Svc_R_GetRecord(loRequest).CSTATUS)
        ' Once submitted, a second submit is refused.
        Assert.Contains("Only a draft", Fault(Sub() loClient.doSubmitProcess(loRequest)))
        loClient.doRedraftProcess(loRequest)
        Assert.Equal("DRAFT", loClient.Svc_R_GetRecord(loRequest).CSTATUS)
        ' VM000009 was never saved.
        Assert.Contains("not found", Fault(Sub() loClient.doSubmitProcess(Request("BFT10", "VM000009"))))
    End Sub

    <Fact>
    Public Sub MaintenancePickListsAreReadForTheContext()
        Venue("BFT11")
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFT11', 'BFT11', 'Tower')")
        ' FIN belongs to company BFT11X and is not expected in the BFT11 list.
        Sql("INSERT INTO DEPARTMENT (CCOMPANY_ID, CDEPT_CODE, CDEPT_NAME) VALUES ('BFT11', 'ENG', 'Engineering'), ('BFT11X', 'FIN', 'Finance')")
        Assert.Equal({"Tower"}, Stream(Of IBFT00200StreamingService, BFT00200Common.ComboBoxDTO)("BFT00200StreamingService", Function(c) c.GetCmbProperty(),
                                    "CCOMPANY_ID", "BFT11").Select(Function(r) r.CNAME))
        ' The department list is asked with a transaction code and user, and returns only ENG.
        Assert.Equal({"ENG"}, Stream(Of IBFT00200StreamingService, BFT00200Common.ComboBoxDTO)("BFT00200StreamingService", Function(c) c.GetCmbDeptCode(),
                                  "CPROPERTY_ID", "BFT11", "CTRANSACTION_CODE", "BF01", "CUSER_ID", "U1").Select(Function(r) r.CCODE))
        ' Only the active F1 is listed; F2 is inactive.
        Assert.Equal({"F1"}, Stream(Of IBFT00200StreamingService, BFT00200Common.BFT00200CommonDTO)("BFT00200StreamingService", Function(c) c.getCmbFacilityList(),
                                 "CPROPERTY_ID", "BFT11", "CLANG_ID", "EN").Select(Function(r) r.CFACILITY_CODE))
        Assert.Equal({"V1"}, Stream(Of IBFT00200StreamingService, BFT00200Common.BFT00200CommonDTO)("BFT00200StreamingService", Function(c) c.getCmbVenueList(),
                                 "CPROPERTY_ID", "BFT11", "CFACILITY_CODE", "F1", "CLANG_ID", "EN").Select(Function(r) r.CVENUE_CODE))
    End Sub

End Class
