Imports PAT00100Back
Imports PAT00100Common

Public Class PATests

    ''' <summary>
    ''' Property C+"P" seen by U1: unit A (building B1, type OFF, tenant TA Ann), unit B (B2, SHOP, TB Bob); a CAR costs 100,
    ''' a MOTO 20; the active quota Q1 gives type OFF one free CAR. Registered: A's cars 1, 2 in 202401, 3 in 202402; B's moto 4 in 202402.
    ''' </summary>
    Private Shared Function Parked(C As String, Optional plRegister As Boolean = True) As IPAT00100Service
        PAM00100Tests.Seen(C, C & "P")
        ' All seeding runs as one batch of statements, and the anonymous object supplies @C and
        ' @P. Its first member takes the name C from the argument itself. Every row is keyed by
        ' company and property, so tests passing different C values do not see each other's data.
        Sql("INSERT INTO BUILDING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID) VALUES (@C, @P, 'B1'), (@C, @P, 'B2');" &
            "INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME, CUNIT_TYPE) VALUES (@C, @P, 'B1', 'F', 'A', 'Unit A', 'OFF'), (@C, @P, 'B2', 'F', 'B', 'Unit B', 'SHOP');" &
            "INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CUNIT_ID) VALUES (@C, @P, 'TA', 'Ann', 'B1', 'A'), (@C, @P, 'TB', 'Bob', 'B2', 'B');" &
            "INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES (@C, @P, 'CAR', 'Car'), (@C, @P, 'MOTO', 'Moto');" &
            "INSERT INTO PA_PARKING_PRICE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, NPRICE) VALUES (@C, @P, 'CAR', 100), (@C, @P, 'MOTO', 20);" &
            "INSERT INTO PA_QUOTA (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID) VALUES (@C, @P, 'Q1');" &
            "INSERT INTO PA_QUOTA_VEHICLE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CVEHICLE_TYPE, NQUOTA) VALUES (@C, @P, 'Q1', 'CAR', 1);" &
            "INSERT INTO PA_QUOTA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CUNIT_TYPE) VALUES (@C, @P, 'Q1', 'OFF')", New With {C, .P = C & "P"})
        Dim loClient = Client(Of IPAT00100Service)("PAT00100Service")
        ' Passing False leaves the registrations out, so a caller can save them itself and see the
        ' first car come back free.
        If plRegister Then
            ' Arguments after the id are positional, so the last entry is unit B, type MOTO,
            ' period 202402. Reg then derives its tenant as TB.
            For Each loReg In {Reg(C, "1"), Reg(C, "2"), Reg(C, "3", pcPeriod:="202402"), Reg(C, "4", "B", "MOTO", "202402")}
                loClient.Svc_R_Save(loReg, eCRUDMode.AddMode)
            Next
        End If
        Return loClient
    End Function

    Private Shared Function Reg(C As String, pcId As String, Optional pcUnit As String = "A", Optional pcType As String = "CAR", Optional pcPeriod As String = "202401") As PAT00100DTO
        ' The tenant id is "T" plus the unit, which matches the seeded TA and TB. The police
        ' number and RFID are "PN" and "RF" plus the id, and the RFID checks rely on PN3 and RF2
        ' being built this way.
        Return New PAT00100DTO With {.CCOMPANY_ID = C, .CPROPERTY_ID = C & "P", .CPARKING_ID = pcId, .CUNIT_ID = pcUnit, .CTENANT_ID = "T" & pcUnit,
                                     .CVEHICLE_TYPE = pcType, .CPOLICE_NO = "PN" & pcId, .CRFID = "RF" & pcId, .CPERIOD = pcPeriod}
    End Function

    ''' <summary>The rows of a streaming call of TContract's service class, shown and joined; pcContext is "KEY value KEY value...".</summary>
    Private Shared Function Rows(Of TContract, TRow)(poCall As Func(Of TContract, Channels.Message), poShow As Func(Of TRow, String), pcContext As String) As String
        ' The service name is the contract's type name minus its first character, so
        ' IPAR00100StreamingService is called as PAR00100StreamingService. The context is split on
        ' single spaces into alternating keys and values, so no value passed here may contain a
        ' space.
        Return String.Join(", ", Stream(Of TContract, TRow)(GetType(TContract).Name.Substring(1), poCall, pcContext.Split(" "c)).Select(poShow))
    End Function

    Private Shared Function Codes(Of TContract, TRow As PAM00100Common.ComboboxDTO)(poCall As Func(Of TContract, Channels.Message), pcContext As String) As String
        ' Each pick-list row is reduced to its CCODE, so assertions compare codes only.
        Return Rows(Of TContract, TRow)(poCall, Function(r) r.CCODE, pcContext)
    End Function

    <Fact>
    Public Sub RegistrationIsSavedWithItsFeeReadAndDeleted()
        Dim loClient = Parked("PAT1", False)
        ' Unit A is of type OFF and Q1 allows one free CAR, so the first car of 202401 comes back
        ' with LFREE set.
        Assert.True(loClient.Svc_R_Save(Reg("PAT1", "1"), eCRUDMode.AddMode).LFREE)
        ' The second car of the same unit and period is past the quota, so it pays the CAR price
        ' of 100.
        Assert.Equal(100D, loClient.Svc_R_Save(Reg("PAT1", "2"), eCRUDMode.AddMode).NPARKING_FEE)
        ' Editing the same key to MOTO recomputes the fee from the MOTO price, 20.
        Assert.Equal(20D, loClient.Svc_R_Save(Reg("PAT1", "2", pcType:="MOTO"), eCRUDMode.EditMode).NPARKING_FEE)
        Assert.Equal("MOTO", loClient.Svc_R_GetRecord(Reg("PAT1", "2")).CVEHICLE_TYPE)
        loClient.Svc_R_Delete(Reg("PAT1", "2"))
        ' After the delete, reading the key faults instead of returning an empty record.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(Reg("PAT1", "2"))))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnExistingKeyAMissingKeyAndATypeWithoutPrice()
        Dim loClient = Parked("PAT2")
        ' Car 1 was already registered by Parked, so adding it again faults.
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "1"), eCRUDMode.AddMode)))
        ' Id 9 was never saved, so editing it faults.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "9"), eCRUDMode.EditMode)))
        ' BUS has no row in PA_PARKING_PRICE, so even an add is refused.
        Assert.Contains("no parking price", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "5", pcType:="BUS"), eCRUDMode.AddMode)))
    End Sub

    <Fact>
    Public Sub FreeParkingVehicleCountAndTotalFeeComeFromTheRegistrations()
        Dim loClient = Parked("PAT3")
        ' The probe is an unsaved car 5. In 202401, unit A's cars 1 and 2 already use the one free
        ' slot. In 202403, unit A has no car yet. Unit B is of type SHOP, which Q1 does not cover.
        Assert.Equal({False, True, False}, {loClient.getFreeParking(Reg("PAT3", "5")), loClient.getFreeParking(Reg("PAT3", "5", pcPeriod:="202403")),
                                            loClient.getFreeParking(Reg("PAT3", "5", "B"))})
        ' Only cars 1 and 2 count: car 3 is in 202402, and the probe itself was never saved.
        Assert.Equal(2, loClient.getNoofVehicle(Reg("PAT3", "5")).NNO_OF_VEHICLE)
        ' Car 1 is free and car 2 pays 100, so the period total is 0 + 100 = 100.
        Assert.Equal(100D, loClient.getTotalParkingFee(Reg("PAT3", "5")).NTOTAL_PARKING_FEE)
    End Sub

    <Fact>
    Public Sub RfidAndPoliceNumberChangeUnlessAnotherVehicleOfThePeriodHoldsThem()
        Dim loClient = Parked("PAT4")
        Dim loReg = Reg("PAT4", "1")
        loReg.CRFID = "NEW"
        ' PN3 belongs to car 3, but that car is in period 202402, so car 1 in 202401 may take the
        ' number.
        loReg.CPOLICE_NO = "PN3"
        loClient.doUpdateRFID(loReg)
        loClient.doReplacementPoliceNo(loReg)
        Dim loRead = loClient.Svc_R_GetRecord(loReg)
        ' Both changes are read back from the stored record, not from loReg.
        Assert.Equal("NEW PN3", $"{loRead.CRFID} {loRead.CPOLICE_NO}")

        ' RF2 and PN2 belong to car 2 in the same period, 202401, so both updates below are
        ' refused.
        loReg.CRFID = "RF2"
        loReg.CPOLICE_NO = "PN2"
        Assert.Contains("in use", Fault(Sub() loClient.doUpdateRFID(loReg)))
        Assert.Contains("registered for another", Fault(Sub() loClient.doReplacementPoliceNo(loReg)))
        Assert.Contains("not found", Fault(Sub() loClient.doUpdateRFID(Reg("PAT4", "9"))))
    End Sub

    <Fact>
    Public Sub TermsOfParkingAreThoseOfTheProperty()
        ' No property or unit rows are needed, because the terms come from the PA_SETUP row of the
        ' property id passed.
        Sql("INSERT INTO PA_SETUP (CCOMPANY_ID, CPROPERTY_ID, CTERM_CONDITION) VALUES ('PAT5', 'PAT5P', 'No overnight parking')")
        Dim loClient = Client(Of IPAT00100Service)("PAT00100Service")
        Assert.Equal("No overnight parking", loClient.getTermConditionParking("PAT5P"))
        ' A property without a setup row faults instead of returning an empty text.
        Assert.Contains("not found", Fault(Sub() loClient.getTermConditionParking("PAT5X")))
    End Sub

    <Fact>
    Public Sub ParkingListAndPickListsOfTheRegistration()
        Parked("PAT6")
        ' Fields a call leaves Nothing drop out of the join, so one formatter shows both full list
        ' rows and name-only pick-list rows.
        Dim Show = Function(r As PAT00100CommonDTO) String.Join(" ", {r.CPARKING_ID, r.CUNIT_NAME, r.CTENANT_NAME, r.CVEHICLE_TYPE_NAME}.Where(Function(x) x IsNot Nothing))
        Dim Pat = Function(poCall As Func(Of IPAT00100StreamingService, Channels.Message), pcContext As String) Rows(poCall, Show, pcContext)
        ' Unit A with CAR gives cars 1 to 3 across both periods.
        Assert.Equal("1 Unit A Ann Car, 2 Unit A Ann Car, 3 Unit A Ann Car", Pat(Function(c) c.getParkingList(), "CPROPERTY_ID PAT6P CUNIT_ID A CVEHICLE_TYPE CAR CUSER_ID U1"))
        ' The MOTO filter alone, with no unit given, finds moto 4 of unit B.
        Assert.Equal("4 Unit B Bob Moto", Pat(Function(c) c.getParkingList(), "CPROPERTY_ID PAT6P CVEHICLE_TYPE MOTO CUSER_ID U1"))
        Assert.Equal("Unit A, Unit B", Pat(Function(c) c.getCmbUnit(), "CPROPERTY_ID PAT6P CUSER_ID U1"))
        ' Only U1 was given the property by Parked, so U2 gets no units.
        Assert.Equal("", Pat(Function(c) c.getCmbUnit(), "CPROPERTY_ID PAT6P CUSER_ID U2"))
        Assert.Equal("Bob", Pat(Function(c) c.getCmbTenant(), "CPROPERTY_ID PAT6P CUNIT_ID B CUSER_ID U1"))
        Assert.Equal("PAT6P", Codes(Of IPAT00100StreamingService, ComboboxDTO)(Function(c) c.GetCmbProperty(), "CCOMPANY_ID PAT6 CUSER_ID U1"))
        Assert.Equal("CAR, MOTO", Codes(Of IPAT00100StreamingService, ComboboxDTO)(Function(c) c.getCmbVehicleType(), "CPROPERTY_ID PAT6P CUSER_ID U1"))
        ' Unit A's cars fall in 202401 and 202402, and each period appears once, newest first.
        Assert.Equal("202402, 202401", Codes(Of IPAT00100StreamingService, ComboboxDTO)(Function(c) c.getParkingPeriodList(),
                                                                                      "CPROPERTY_ID PAT6P CVEHICLE_TYPE CAR CTENANT_ID TA CUNIT_ID A"))
    End Sub

    <Fact>
    Public Sub ReportOfAPropertyAndPeriodCountsVehiclesAndFeesPerType()
        Parked("PAR1")
        ' Only cars were registered in 202401: two of them, one free, so the row reads 2 vehicles
        ' and 100. The :0 format drops the decimal part of the fee.
        Assert.Equal("Car 2 100", Rows(Of IPAR00100StreamingService, PAR00100Common.PAR00100CommonDTO)(Function(c) c.getReport(),
            Function(r) $"{r.CVEHICLE_TYPE_NAME} {r.NNO_OF_VEHICLE} {r.NTOTAL_PARKING_FEE:0}", "CPROPERTY_ID PAR1P CPERIOD 202401"))
        Assert.Equal("PAR1P", Codes(Of IPAR00100StreamingService, PAR00100Common.ComboboxDTO)(Function(c) c.GetCmbProperty(), "CCOMPANY_ID PAR1 CUSER_ID U1"))
    End Sub

    <Fact>
    Public Sub ReportOfAVehicleTypeListsItsVehiclesOfThePeriod()
        Parked("PAR2")
        ' Car 1 is inside the free quota, so its fee is 0, while car 2 pays 100. Moto 4 is another
        ' type and car 3 another period.
        Assert.Equal("1 PN1 0, 2 PN2 100", Rows(Of IPAR00200StreamingService, PAR00200Common.PAR00200CommonDTO)(Function(c) c.getReport(),
            Function(r) $"{r.CPARKING_ID} {r.CPOLICE_NO} {r.NPARKING_FEE:0}", "CPROPERTY_ID PAR2P CVEHICLE_TYPE CAR CPERIOD 202401"))
        Assert.Equal("PAR2P", Codes(Of IPAR00200StreamingService, PAR00200Common.ComboboxDTO)(Function(c) c.GetCmbProperty(), "CCOMPANY_ID PAR2 CUSER_ID U1"))
        Assert.Equal("CAR, MOTO", Codes(Of IPAR00200StreamingService, PAR00200Common.ComboboxDTO)(Function(c) c.getCmbVehicleType(), "CPROPERTY_ID PAR2P CUSER_ID U1"))
    End Sub

    <Fact>
    Public Sub ReportOverDatesTakesOneOrAllBuildingsUnitsAndTenants()
        Parked("PAR3")
        ' Every call shares the property, user and date range. pcFilter adds the building, unit
        ' and tenant keys, and each LALL_ flag stands for all of that level.
        Dim Report = Function(pcFilter As String) Rows(Of IPAR00300StreamingService, PAR00300Common.PAR00300CommonDTO)(Function(c) c.getReport(), Function(r) r.CPARKING_ID,
            "CPROPERTY_ID PAR3P CUSER_ID U1 CFROM_DATE 20240115 CTO_DATE 20240220 " & pcFilter)
        Assert.Equal("1, 2, 3, 4", Report("LALL_BUILDING true LALL_UNIT true LALL_TENANT true"))
        ' Building B2 holds only unit B, so only moto 4 remains.
        Assert.Equal("4", Report("CBUILDING_ID B2 LALL_UNIT true LALL_TENANT true"))
        Assert.Equal("1, 2, 3", Report("LALL_BUILDING true CUNIT_ID A CTENANT_ID TA"))
        ' Tenant TB belongs to unit B, so pairing it with unit A matches nothing.
        Assert.Equal("", Report("LALL_BUILDING true CUNIT_ID A CTENANT_ID TB"))

        ' One context serves all four pick lists, and each call reads the keys it needs.
        Dim Combo = Function(poCall As Func(Of IPAR00300StreamingService, Channels.Message)) Codes(Of IPAR00300StreamingService, PAR00300Common.ComboboxDTO)(
            poCall, "CCOMPANY_ID PAR3 CPROPERTY_ID PAR3P CBUILDING_ID B1 CUNIT_ID A CUSER_ID U1")
        ' B1 and B2 both come back although the context names B1, while the unit and tenant lists
        ' hold only A and TA.
        Assert.Equal("PAR3P | B1, B2 | A | TA", String.Join(" | ", Combo(Function(c) c.GetCmbProperty()), Combo(Function(c) c.getCmbBuilding()),
                                                             Combo(Function(c) c.getCmbUnit()), Combo(Function(c) c.getCmbTenant())))
    End Sub

End Class
