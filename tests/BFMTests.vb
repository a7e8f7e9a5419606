Imports BFM00300Back
Imports BFM00300Common

''' <summary>The facility master (BFM00100-BFM00400): each test stores its rows under its own property ids (BFMn).</summary>
Public Class BFMTests

    ''' <summary>
    ''' Turns rows into a string array so that Assert.Equal can compare them, in order, with an
    ''' array literal.
    ''' </summary>
    Private Shared Function Codes(Of T)(poRows As IEnumerable(Of T), poCode As Func(Of T, String)) As String()
        Return poRows.Select(poCode).ToArray()
    End Function

    ''' <summary>
    ''' Stores a booking that is always for facility F1, venue V1 and tenant T1 with fee 50; the
    ''' tests give their bookings dates in 2099, so they lie ahead of the current date.
    ''' </summary>
    Private Shared Sub Booking(pcProperty As String, pcNo As String, pcDate As String, pcStart As String, pcEnd As String, pcStatus As String)
        Sql("INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CTENANT_ID, CBOOKING_DATE, CBOOKING_START_TIME, " &
            "CBOOKING_END_TIME, CSTATUS, NBOOKING_FEE) VALUES (@P, @N, 'F1', 'V1', 'T1', @D, @S, @E, @ST, 50)",
            New With {.P = pcProperty, .N = pcNo, .D = pcDate, .S = pcStart, .E = pcEnd, .ST = pcStatus})
    End Sub

    <Fact>
    Public Sub BookingParametersAreSavedAndReadWithTheirLimits()
        Dim loClient = Client(Of IBFM00100Service)("BFM00100Service")
        Dim loParam As New BFM00100Back.BFM00100DTO With {.CPROPERTY_ID = "BFM1", .NLAST_BOOK_TIME_TERRITORY = 2, .NMAX_CHOOSE_SLOT_TIME = 3,
            .NMAX_BOOKING_EACH_TENANT = 4, .NVAT_PERCENTAGE = 10.5D, .CPAYMENT_GATEWAY = "PG1"}
        ' The parameter is added with a limit of 4 bookings per tenant, then edited to 5.
        loClient.Svc_R_Save(loParam, eCRUDMode.AddMode)
        loParam.NMAX_BOOKING_EACH_TENANT = 5
        Assert.Equal(5, loClient.Svc_R_Save(loParam, eCRUDMode.EditMode).NMAX_BOOKING_EACH_TENANT)
        ' The VAT of 10.5 set on add must still be there after the edit.
        Assert.Equal(10.5D, loClient.Svc_R_GetRecord(New BFM00100Back.BFM00100DTO With {.CPROPERTY_ID = "BFM1"}).NVAT_PERCENTAGE)

        ' The getters give 2, 3 and 5 from the saved row; BFM1-NONE has no parameter row and is
        ' expected to give 0 rather than a fault.
        Assert.Equal({2, 3, 5, 0}, {loClient.getDefaultLastBookTimeTerritory("BFM1"), loClient.checkMaxChooseSlotTime("BFM1"),
                                    loClient.checkMaxBookingEachTenant("BFM1"), loClient.checkMaxChooseSlotTime("BFM1-NONE")})
        ' The facility service's default VAT is expected to be the 10.5 saved through the
        ' parameter service for the same property.
        Assert.Equal(10.5D, Client(Of IBFM00300Service)("BFM00300Service").getDefaultVATPercentage("BFM1"))
    End Sub

    <Fact>
    Public Sub PropertyAndPaymentPickListsAreReadForTheContext()
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('BFM2', 'BFM2A', 'Tower'), ('BFM2', 'BFM2B', 'Mall')")
        ' U1 is linked only to BFM2B, so the lists that take a user keep only Mall.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES ('BFM2', 'U1', 'BFM2B')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFM2', 'BF_PAYMENT_GATEWAY', 'PG1', 'Gateway'), " &
            "('BFM2', 'BF_PAYMENT_METHOD', 'CASH', 'Cash'), ('BFM2', 'BF_PAYMENT_METHOD', 'VA', 'Virtual account')")

        ' BFM00100's property list takes the user and gives only Mall.
        Dim loProps = Stream(Of IBFM00100StreamingService, BFM00100Common.BFM00100CommonDTO)("BFM00100StreamingService", Function(c) c.GetCmbProperty(),
                                                                                            "CCOMPANY_ID", "BFM2", "CUSER_ID", "U1")
        Assert.Equal({"Mall"}, Codes(loProps, Function(r) r.CNAME))
        ' BFM00300's property list is read without a user and gives both properties.
        Assert.Equal({"BFM2A", "BFM2B"}, Codes(Stream(Of IBFM00300StreamingService, ComboBoxDTO)("BFM00300StreamingService", Function(c) c.GetCmbProperty(),
                                                                                                "CCOMPANY_ID", "BFM2"), Function(r) r.CCODE))
        ' BFM00400's property list takes the user again, so only BFM2B is expected.
        Assert.Equal({"BFM2B"}, Codes(Stream(Of IBFM00400StreamingService, BFM00400Common.ComboBoxDTO)("BFM00400StreamingService", Function(c) c.GetCmbProperty(),
                                                                                                      "CCOMPANY_ID", "BFM2", "CUSER_ID", "U1"), Function(r) r.CCODE))
        ' Only the class BF_PAYMENT_GATEWAY row is a gateway; the two BF_PAYMENT_METHOD rows must
        ' stay out of it.
        Assert.Equal({"Gateway"}, Codes(Stream(Of IBFM00100StreamingService, BFM00100Common.BFM00100CommonDTO)("BFM00100StreamingService",
                                        Function(c) c.GetCmbPaymentGateway(), "CLANG_ID", "BFM2"), Function(r) r.CNAME))
        Assert.Equal({"PG1"}, Codes(Stream(Of IBFM00400StreamingService, BFM00400Common.ComboBoxDTO)("BFM00400StreamingService",
                                    Function(c) c.GetCmbPaymentGateway(), "CLANG_ID", "BFM2"), Function(r) r.CCODE))
        ' Both payment methods of language BFM2 are expected, CASH before VA.
        Assert.Equal({"CASH", "VA"}, Codes(Stream(Of IBFM00300StreamingService, ComboBoxDTO)("BFM00300StreamingService",
                                           Function(c) c.GetCmbPaymentMethod(), "CLANG_ID", "BFM2"), Function(r) r.CCODE))
    End Sub

    <Fact>
    Public Sub IconIsSavedListedAndDeletedAndKnownInUse()
        Dim loClient = Client(Of IBFM00200Service)("BFM00200Service")
        ' Icons carry no property id, so the code is prefixed BFM3- to keep it apart from other
        ' tests' icons; the image text must come back unchanged.
        loClient.Svc_R_Save(New BFM00200Back.BFM00200DTO With {.CICON_CODE = "BFM3-POOL", .CICON_NAME = "Pool", .CICON_IMAGE = "iVBO"}, eCRUDMode.AddMode)
        Assert.Equal("iVBO", loClient.Svc_R_GetRecord(New BFM00200Back.BFM00200DTO With {.CICON_CODE = "BFM3-POOL"}).CICON_IMAGE)
        ' Contains and not Equal, since the icon lists also hold icons stored by other tests.
        Assert.Contains("Pool", Codes(Stream(Of IBFM00200StreamingService, BFM00200Common.BFM00200CommonDTO)("BFM00200StreamingService",
                                      Function(c) c.getIconList(), "CUSER_ID", "U1", "CLANG_ID", "EN"), Function(r) r.CICON_NAME))
        Assert.Contains("BFM3-POOL", Codes(Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)("BFM00300StreamingService",
                                           Function(c) c.getIconList(), "CLANG_ID", "EN"), Function(r) r.CICON_CODE))

        ' getIconExist stays False until a facility row refers to the icon, and is True once one
        ' does.
        Assert.False(loClient.getIconExist("BFM3-POOL"))
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CICON_CODE) VALUES ('BFM3', 'F1', 'BFM3-POOL')")
        Assert.True(loClient.getIconExist("BFM3-POOL"))
        ' The delete goes through although the icon is still in use by facility F1 of BFM3, and a
        ' read afterwards is expected to fault with "not found".
        loClient.Svc_R_Delete(New BFM00200Back.BFM00200DTO With {.CICON_CODE = "BFM3-POOL"})
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(New BFM00200Back.BFM00200DTO With {.CICON_CODE = "BFM3-POOL"})))
    End Sub

    <Fact>
    Public Sub FacilityIsMaintainedListedAndCountsItsBookingsToCome()
        ' The icon BFM4-GYM must exist before doUpdateIconCode can point a facility at it; compare
        ' the "Icon not found" fault in the activation test.
        Sql("INSERT INTO BF_ICON (CICON_CODE, CICON_NAME) VALUES ('BFM4-GYM', 'Gym')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFM4', 'BF_PAYMENT_METHOD', 'CASH', 'Cash')")
        Dim loClient = Client(Of IBFM00300Service)("BFM00300Service")
        Dim loFacility As New BFM00300DTO With {.CPROPERTY_ID = "BFM4", .CFACILITY_CODE = "F1", .CFACILITY_NAME = "Court", .CPAYMENT_METHOD = "CASH", .LACTIVE = True}
        loClient.Svc_R_Save(loFacility, eCRUDMode.AddMode)
        loFacility.CICON_CODE = "BFM4-GYM"
        ' doUpdateIconCode sets the icon of the facility added just before, and the record read
        ' back must carry it.
        loClient.doUpdateIconCode(loFacility)
        Assert.Equal("BFM4-GYM", loClient.Svc_R_GetRecord(loFacility).CICON_CODE)
        ' The list is read in language BFM4, matching the CODE_LIST row above, so it gives the
        ' payment method name Cash next to the icon name Gym.
        Dim loRow = Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)("BFM00300StreamingService", Function(c) c.getFacilityList(),
                                                                            "CPROPERTY_ID", "BFM4", "CLANG_ID", "BFM4").Single()
        Assert.Equal({"Court", "Gym", "Cash"}, {loRow.CFACILITY_NAME, loRow.CICON_NAME, loRow.CPAYMENT_METHOD_NAME})

        Booking("BFM4", "B1", "20990101", "08:00", "09:00", "NEW")
        Booking("BFM4", "B2", "20990101", "09:00", "10:00", "USED")
        ' Both bookings lie in 2099, yet only the NEW one is counted; the USED one is not, giving
        ' 1.
        Assert.Equal(1, loClient.checkRebookingFacility(loFacility))
        loClient.Svc_R_Delete(loFacility)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loFacility)))
    End Sub

    <Fact>
    Public Sub ActivationRefusesTheStatusARecordAlreadyHas()
        ' The facility is stored active and the venue inactive, opposite to the statuses the DTOs
        ' below ask for.
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, LACTIVE) VALUES ('BFM5', 'F1', 1)")
        Sql("INSERT INTO BF_VENUE (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, LACTIVE) VALUES ('BFM5', 'F1', 'V1', 0)")
        Dim loFacilities = Client(Of IBFM00300Service)("BFM00300Service")
        Dim loVenues = Client(Of IBFM00303Service)("BFM00303Service")
        Dim loFacility As New BFM00300DTO With {.CPROPERTY_ID = "BFM5", .CFACILITY_CODE = "F1", .LACTIVE = False}
        Dim loVenue As New BFM00303DTO With {.CPROPERTY_ID = "BFM5", .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1", .LACTIVE = True}

        ' The DTO's LACTIVE is the status asked for: False makes the active facility inactive, and
        ' asking again is expected to fault with "already inactive".
        loFacilities.doActiveProcess(loFacility)
        Assert.False(loFacilities.Svc_R_GetRecord(loFacility).LACTIVE)
        Assert.Contains("already inactive", Fault(Sub() loFacilities.doActiveProcess(loFacility)))
        ' The venue goes from inactive to active the same way, and a second call faults with
        ' "already active".
        loVenues.doActiveProcess3(loVenue)
        Assert.True(loVenues.Svc_R_GetRecord(loVenue).LACTIVE)
        Assert.Contains("already active", Fault(Sub() loVenues.doActiveProcess3(loVenue)))
        loVenue.CVENUE_CODE = "V9"
        ' V9 has no row, so the activation faults with "not found".
        Assert.Contains("not found", Fault(Sub() loVenues.doActiveProcess3(loVenue)))
        loFacility.CICON_CODE = "BFM5-NONE"
        ' BFM5-NONE is not a stored icon, so setting it faults with "Icon not found".
        Assert.Contains("Icon not found", Fault(Sub() loFacilities.doUpdateIconCode(loFacility)))
    End Sub

    <Fact>
    Public Sub BookingFeesAreMaintainedAndListedForActiveFacilities()
        ' F2 is inactive and must not show in the facility pick list below.
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, LACTIVE) VALUES ('BFM6', 'F1', 'Court', 1), ('BFM6', 'F2', 'Old', 0)")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFM6', 'BF_FEE_TYPE', 'WEEKEND', 'Weekend')")
        Dim loClient = Client(Of IBFM00302Service)("BFM00302Service")
        Dim loFee As New BFM00302DTO With {.CPROPERTY_ID = "BFM6", .CFACILITY_CODE = "F1", .CFEE_TYPE = "WEEKEND", .NFEE_AMOUNT = 100D}
        ' The fee is added as 100 and edited to 120.
        loClient.Svc_R_Save(loFee, eCRUDMode.AddMode)
        loFee.NFEE_AMOUNT = 120D
        loClient.Svc_R_Save(loFee, eCRUDMode.EditMode)

        Dim loRow = Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)("BFM00300StreamingService", Function(c) c.getBookingFeeList(),
                                                                            "CPROPERTY_ID", "BFM6", "CFACILITY_CODE", "F1", "CLANG_ID", "BFM6").Single()
        ' The fee type name Weekend comes from CODE_LIST in language BFM6, and the amount is
        ' expected to print as "120".
        Assert.Equal({"Weekend", "120"}, {loRow.CFEE_TYPE_NAME, loRow.NFEE_AMOUNT.ToString()})
        ' Only the active F1 is expected; F2 is left out.
        Assert.Equal({"F1"}, Codes(Stream(Of IBFM00300StreamingService, ComboBoxDTO)("BFM00300StreamingService", Function(c) c.getCmbFacilityList(),
                                                                                     "CPROPERTY_ID", "BFM6", "CLANG_ID", "BFM6"), Function(r) r.CCODE))
        loClient.Svc_R_Delete(loFee)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loFee)))
    End Sub

    <Fact>
    Public Sub VenueIsMaintainedFromItsDefaultsAndKnowsItsBookings()
        Sql("INSERT INTO BF_PARAMETER (CPROPERTY_ID, NMAX_CHOOSE_SLOT_TIME) VALUES ('BFM7', 3)")
        Dim loClient = Client(Of IBFM00303Service)("BFM00303Service")
        ' The defaults are expected to mark the venue free and active and to take the maximum slot
        ' time 3 from the property's BF_PARAMETER row.
        Dim loVenue = loClient.defaultValueFreeFacility("BFM7")
        Assert.True(loVenue.LFREE_FACILITY AndAlso loVenue.LACTIVE AndAlso loVenue.NMAX_CHOOSE_SLOT_TIME = 3)
        loVenue.CFACILITY_CODE = "F1"
        loVenue.CVENUE_CODE = "V1"
        loVenue.CVENUE_NAME = "Court A"
        loClient.Svc_R_Save(loVenue, eCRUDMode.AddMode)
        loVenue.CVENUE_NAME = "Court B"
        ' The save in edit mode is expected to return the record with the new name.
        Assert.Equal("Court B", loClient.Svc_R_Save(loVenue, eCRUDMode.EditMode).CVENUE_NAME)
        Assert.Equal({"Court B"}, Codes(Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)("BFM00300StreamingService", Function(c) c.getVenueList(),
                                        "CPROPERTY_ID", "BFM7", "CFACILITY_CODE", "F1", "CLANG_ID", "EN"), Function(r) r.CVENUE_NAME))

        ' Without bookings the venue has no transactions; one CANCELLED booking already counts,
        ' giving 1.
        Assert.Equal(0, loClient.checkHasTransaction(loVenue))
        Booking("BFM7", "B1", "20990101", "08:00", "09:00", "CANCELLED")
        Assert.Equal(1, loClient.checkHasTransaction(loVenue))
        loClient.Svc_R_Delete(loVenue)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loVenue)))
    End Sub

    <Fact>
    Public Sub AvailabilityShowsAVenuesMonthDaySlotsAndHints()
        ' Only F1 and its venue V1 are active; F2 and V2 must stay out of the pick lists.
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, LACTIVE) VALUES ('BFM8', 'F1', 'Court', 1), ('BFM8', 'F2', 'Old', 0)")
        Sql("INSERT INTO BF_VENUE (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CVENUE_NAME, LACTIVE) VALUES ('BFM8', 'F1', 'V1', 'Court A', 1), ('BFM8', 'F1', 'V2', 'Shut', 0)")
        ' V1 has three one-hour slots from 08:00 to 11:00, which the day list below follows.
        Sql("INSERT INTO BF_VENUE_SLOT (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CSTART_TIME, CEND_TIME) VALUES " &
            "('BFM8', 'F1', 'V1', '08:00', '09:00'), ('BFM8', 'F1', 'V1', '09:00', '10:00'), ('BFM8', 'F1', 'V1', '10:00', '11:00')")
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME) VALUES ('BFM8', 'BFM8', 'T1', 'Ann')")
        Sql("INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES ('BFM8', 'BF_BOOKING_STATUS', 'OPEN', 'Open')")
        ' B1 spans the 09:00 and 10:00 slots, B2 is cancelled, B3 falls later in March and B4 in
        ' April.
        Booking("BFM8", "B1", "20990305", "09:00", "11:00", "OPEN")
        Booking("BFM8", "B2", "20990305", "08:00", "09:00", "CANCELLED")
        Booking("BFM8", "B3", "20990320", "08:00", "09:00", "NEW")
        Booking("BFM8", "B4", "20990401", "08:00", "09:00", "NEW")
        Const SVC = "BFM00300StreamingService"

        Assert.Equal({"F1"}, Codes(Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)(SVC, Function(c) c.getCmbFacilityList4(),
                                   "CPROPERTY_ID", "BFM8", "CLANG_ID", "EN"), Function(r) r.CFACILITY_CODE))
        Assert.Equal({"V1"}, Codes(Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)(SVC, Function(c) c.getCmbVenueList4(),
                                   "CPROPERTY_ID", "BFM8", "CFACILITY_CODE", "F1", "CLANG_ID", "EN"), Function(r) r.CVENUE_CODE))
        ' The month is sent as "3" without a leading zero here.
        Dim loMonth = Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)(SVC, Function(c) c.getViewList4(),
                      "CPROPERTY_ID", "BFM8", "CFACILITY_CODE", "F1", "CVENUE_CODE", "V1", "CYEAR", "2099", "CMONTH", "3")
        ' B2 is cancelled and is not counted, so 20990305 shows 1 and not 2; B3 gives 20990320 and
        ' B4 of April is left out.
        Assert.Equal({"20990305:1", "20990320:1"}, Codes(loMonth, Function(r) $"{r.CBOOKING_DATE}:{r.NBOOKING_COUNT}"))
        Dim loDay = Stream(Of IBFM00300StreamingService, BFM00300CommonDTO)(SVC, Function(c) c.getDailyList4(), "CPROPERTY_ID", "BFM8", "CFACILITY_CODE", "F1",
                    "CVENUE_CODE", "V1", "CBOOKING_DATE", "20990305", "CBOOKING_START_TIME", "08:00", "CLANG_ID", "BFM8")
        ' Each slot of V1 from 08:00 is a row: 08:00 has only the cancelled B2 and so no booking,
        ' while B1 fills both the 09:00 and 10:00 slots, with the tenant name from TENANT and the
        ' status name from CODE_LIST in language BFM8.
        Assert.Equal({"08:00:", "09:00:B1 Ann Open", "10:00:B1 Ann Open"}, Codes(loDay, Function(r) $"{r.CBOOKING_START_TIME}:{r.CBOOKING_NO}{If(r.CBOOKING_NO Is Nothing, "", $" {r.CTENANT_NAME} {r.CSTATUS_NAME}")}"))

        Dim loClient = Client(Of IBFM00304Service)("BFM00304Service")
        Dim loSlot As New BFM00304DTO With {.CPROPERTY_ID = "BFM8", .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1", .CBOOKING_DATE = "20990305", .CBOOKING_START_TIME = "10:00"}
        Dim loHint = loClient.getHintInfo4(loSlot)
        ' 10:00 falls inside B1's 09:00 to 11:00, so the hint gives B1, its tenant, end 11:00 and
        ' the fee of 50 that Booking stores.
        Assert.Equal({"B1", "Ann", "11:00", "50"}, {loHint.CBOOKING_NO, loHint.CTENANT_NAME, loHint.CBOOKING_END_TIME, loHint.NBOOKING_FEE.ToString()})
        loSlot.CBOOKING_START_TIME = "08:00"
        ' At 08:00 only the cancelled B2 is booked, so no hint is found.
        Assert.Contains("not found", Fault(Sub() loClient.getHintInfo4(loSlot)))
        ' Reading the record for the slot gives the venue with its facility and venue names.
        Dim loVenue = loClient.Svc_R_GetRecord(loSlot)
        Assert.Equal({"Court", "Court A"}, {loVenue.CFACILITY_NAME, loVenue.CVENUE_NAME})
    End Sub

    <Fact>
    Public Sub VenueSlotsAreMaintainedWhileNoBookingIsToCome()
        Dim loClient = Client(Of IBFM00305Service)("BFM00305Service")
        Dim loSlot As New BFM00305DTO With {.CPROPERTY_ID = "BFM9", .CFACILITY_CODE = "F1", .CVENUE_CODE = "V1", .CSTART_TIME = "08:00", .CEND_TIME = "09:00"}
        ' Slots may be added and edited while no bookings exist.
        Assert.True(loClient.cekEnabledAddEdit(loSlot))
        loClient.Svc_R_Save(loSlot, eCRUDMode.AddMode)
        loSlot.CEND_TIME = "09:30"
        loClient.Svc_R_Save(loSlot, eCRUDMode.EditMode)
        Assert.Equal("09:30", loClient.Svc_R_GetRecord(loSlot).CEND_TIME)
        loClient.Svc_R_Delete(loSlot)
        ' After the delete a read is expected to fault with "not found".
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loSlot)))

        Booking("BFM9", "B1", "20990101", "08:00", "09:00", "USED")
        ' A USED booking does not block slot changes.
        Assert.True(loClient.cekEnabledAddEdit(loSlot))
        Booking("BFM9", "B2", "20990102", "08:00", "09:00", "OPEN")
        ' An OPEN booking in 2099 does block them.
        Assert.False(loClient.cekEnabledAddEdit(loSlot))
    End Sub

    <Fact>
    Public Sub PaymentGatewayConfigurationIsMaintainedAndGivesTheDefaultVATime()
        Dim loClient = Client(Of IBFM00400Service)("BFM00400Service")
        ' Without a gateway configuration the default VA expiry time is 0.
        Assert.Equal(0, loClient.getDefaultVAExpiredTime("BFM10"))
        Dim loConfig As New BFM00400Back.BFM00400DTO With {.CPROPERTY_ID = "BFM10", .CPAYMENT_GATEWAY = "PG1", .CMERCHANT_ID = "M-1", .NVA_EXPIRED_TIME = 24, .LACTIVE = True}
        loClient.Svc_R_Save(loConfig, eCRUDMode.AddMode)
        loConfig.NVA_EXPIRED_TIME = 48
        Assert.Equal(48, loClient.Svc_R_Save(loConfig, eCRUDMode.EditMode).NVA_EXPIRED_TIME)
        ' A second gateway PG2 with 12 hours is saved without LACTIVE, and the default stays 48
        ' from PG1.
        loClient.Svc_R_Save(New BFM00400Back.BFM00400DTO With {.CPROPERTY_ID = "BFM10", .CPAYMENT_GATEWAY = "PG2", .NVA_EXPIRED_TIME = 12}, eCRUDMode.AddMode)
        Assert.Equal(48, loClient.getDefaultVAExpiredTime("BFM10"))
        ' Both configurations are listed in gateway order; PG2 has no merchant id, which prints as
        ' empty text.
        Assert.Equal({"PG1:M-1", "PG2:"}, Codes(Stream(Of IBFM00400StreamingService, BFM00400Common.BFM00400CommonDTO)("BFM00400StreamingService",
                                               Function(c) c.getConfigList(), "CPROPERTY_ID", "BFM10"), Function(r) $"{r.CPAYMENT_GATEWAY}:{r.CMERCHANT_ID}"))
        loClient.Svc_R_Delete(loConfig)
        ' After the delete of PG1 a read of it is expected to fault with "not found".
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loConfig)))
    End Sub

End Class
