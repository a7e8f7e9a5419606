Imports PAT00100Back

Public Class PATests

    ''' <summary>
    ''' Property pcCompany+"P" seen by U1: unit A (building B1, unit type OFF, tenant TA), unit B (building B2, type SHOP, tenant TB);
    ''' a CAR costs 100, a MOTO 20; the active quota Q1 gives unit type OFF one free CAR.
    ''' </summary>
    Private Shared Sub Park(pcCompany As String)
        PAM00100Tests.Seen(pcCompany, pcCompany & "P")
        Dim loKey = New With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P"}
        Sql("INSERT INTO BUILDING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CBUILDING_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'B1', 'North'), (@CCOMPANY_ID, @CPROPERTY_ID, 'B2', 'South')", loKey)
        Sql("INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME, CUNIT_TYPE) VALUES " &
            "(@CCOMPANY_ID, @CPROPERTY_ID, 'B1', 'F1', 'A', 'Unit A', 'OFF'), (@CCOMPANY_ID, @CPROPERTY_ID, 'B2', 'F1', 'B', 'Unit B', 'SHOP')", loKey)
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CUNIT_ID) VALUES " &
            "(@CCOMPANY_ID, @CPROPERTY_ID, 'TA', 'Ann', 'B1', 'A'), (@CCOMPANY_ID, @CPROPERTY_ID, 'TB', 'Bob', 'B2', 'B')", loKey)
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'CAR', 'Car'), (@CCOMPANY_ID, @CPROPERTY_ID, 'MOTO', 'Moto')", loKey)
        Sql("INSERT INTO PA_PARKING_PRICE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, NPRICE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'CAR', 100), (@CCOMPANY_ID, @CPROPERTY_ID, 'MOTO', 20)", loKey)
        Sql("INSERT INTO PA_QUOTA (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'Q1', 1)", loKey)
        Sql("INSERT INTO PA_QUOTA_VEHICLE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CVEHICLE_TYPE, NQUOTA) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'Q1', 'CAR', 1)", loKey)
        Sql("INSERT INTO PA_QUOTA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CUNIT_TYPE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'Q1', 'OFF')", loKey)
    End Sub

    Private Shared Function Reg(pcCompany As String, pcId As String, Optional pcUnit As String = "A", Optional pcType As String = "CAR",
                                Optional pcPeriod As String = "202401") As PAT00100DTO
        Return New PAT00100DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CPARKING_ID = pcId, .CUNIT_ID = pcUnit,
                                     .CTENANT_ID = "T" & pcUnit, .CVEHICLE_TYPE = pcType, .CPOLICE_NO = "PN" & pcId, .CRFID = "RF" & pcId, .CPERIOD = pcPeriod}
    End Function

    ''' <summary>Parks pcCompany's property with its registrations: A's two cars in 202401 (one free), A's car in 202402, B's moto in 202402.</summary>
    Private Shared Function Parked(pcCompany As String) As IPAT00100Service
        Park(pcCompany)
        Dim loClient = Client(Of IPAT00100Service)("PAT00100Service")
        For Each loReg In {Reg(pcCompany, "1"), Reg(pcCompany, "2"), Reg(pcCompany, "3", pcPeriod:="202402"), Reg(pcCompany, "4", "B", "MOTO", "202402")}
            loClient.Svc_R_Save(loReg, eCRUDMode.AddMode)
        Next
        Return loClient
    End Function

    Private Shared Function Codes(Of TContract, TRow As PAM00100Common.ComboboxDTO)(pcClass As String, poCall As Func(Of TContract, Channels.Message), ParamArray paContext() As String) As String
        Return String.Join(" ", Stream(Of TContract, TRow)(pcClass, poCall, paContext).Select(Function(r) r.CCODE))
    End Function

    <Fact>
    Public Sub RegistrationIsSavedWithItsFeeReadAndDeleted()
        Park("PAT1")
        Dim loClient = Client(Of IPAT00100Service)("PAT00100Service")
        Assert.True(loClient.Svc_R_Save(Reg("PAT1", "1"), eCRUDMode.AddMode).LFREE)
        Assert.Equal(100D, loClient.Svc_R_Save(Reg("PAT1", "2"), eCRUDMode.AddMode).NPARKING_FEE)
        Assert.Equal(20D, loClient.Svc_R_Save(Reg("PAT1", "2", pcType:="MOTO"), eCRUDMode.EditMode).NPARKING_FEE)
        Assert.Equal("MOTO", loClient.Svc_R_GetRecord(Reg("PAT1", "2")).CVEHICLE_TYPE)
        loClient.Svc_R_Delete(Reg("PAT1", "2"))
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(Reg("PAT1", "2"))))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnExistingKeyAMissingKeyAndATypeWithoutPrice()
        Dim loClient = Parked("PAT2")
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "1"), eCRUDMode.AddMode)))
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "9"), eCRUDMode.EditMode)))
        Assert.Contains("no parking price", Fault(Sub() loClient.Svc_R_Save(Reg("PAT2", "5", pcType:="BUS"), eCRUDMode.AddMode)))
    End Sub

    <Fact>
    Public Sub FreeParkingVehicleCountAndTotalFeeComeFromTheRegistrations()
        Dim loClient = Parked("PAT3")
        Assert.False(loClient.getFreeParking(Reg("PAT3", "5")))
        Assert.True(loClient.getFreeParking(Reg("PAT3", "5", pcPeriod:="202403")))
        Assert.False(loClient.getFreeParking(Reg("PAT3", "5", "B")))
        Assert.Equal(2, loClient.getNoofVehicle(Reg("PAT3", "5")).NNO_OF_VEHICLE)
        Assert.Equal(100D, loClient.getTotalParkingFee(Reg("PAT3", "5")).NTOTAL_PARKING_FEE)
    End Sub

    <Fact>
    Public Sub RfidAndPoliceNumberChangeUnlessAnotherVehicleOfThePeriodHoldsThem()
        Dim loClient = Parked("PAT4")
        Dim loReg = Reg("PAT4", "1")
        loReg.CRFID = "NEWCARD"
        loClient.doUpdateRFID(loReg)
        loReg.CPOLICE_NO = "PN3"
        loClient.doReplacementPoliceNo(loReg)
        Assert.Equal("NEWCARD PN3", $"{loClient.Svc_R_GetRecord(loReg).CRFID} {loClient.Svc_R_GetRecord(loReg).CPOLICE_NO}")

        loReg.CRFID = "RF2"
        Assert.Contains("in use", Fault(Sub() loClient.doUpdateRFID(loReg)))
        loReg.CPOLICE_NO = "PN2"
        Assert.Contains("registered for another", Fault(Sub() loClient.doReplacementPoliceNo(loReg)))
        Assert.Contains("not found", Fault(Sub() loClient.doUpdateRFID(Reg("PAT4", "9"))))
    End Sub

    <Fact>
    Public Sub TermsOfParkingAreThoseOfTheProperty()
        Sql("INSERT INTO PA_SETUP (CCOMPANY_ID, CPROPERTY_ID, CTERM_CONDITION) VALUES ('PAT5', 'PAT5P', 'No overnight parking')")
        Dim loClient = Client(Of IPAT00100Service)("PAT00100Service")
        Assert.Equal("No overnight parking", loClient.getTermConditionParking("PAT5P"))
        Assert.Contains("not found", Fault(Sub() loClient.getTermConditionParking("PAT5X")))
    End Sub

    <Fact>
    Public Sub ParkingListAndPickListsOfTheRegistration()
        Parked("PAT6")
        Dim lcClass = "PAT00100StreamingService"
        Dim loList = Stream(Of IPAT00100StreamingService, PAT00100Common.PAT00100CommonDTO)(lcClass, Function(c) c.getParkingList(),
                                                                                          "CPROPERTY_ID", "PAT6P", "CUNIT_ID", "A", "CUSER_ID", "U1")
        Assert.Equal({"1 Ann Car 0", "2 Ann Car 100", "3 Ann Car 0"}, loList.Select(Function(r) $"{r.CPARKING_ID} {r.CTENANT_NAME} {r.CVEHICLE_TYPE_NAME} {r.NPARKING_FEE:0}"))
        Assert.Equal(4, Stream(Of IPAT00100StreamingService, PAT00100Common.PAT00100CommonDTO)(lcClass, Function(c) c.getParkingList(),
                                                                                              "CPROPERTY_ID", "PAT6P", "CUSER_ID", "U1").Count)
        Assert.Equal("PAT6P", Codes(Of IPAT00100StreamingService, PAT00100Common.ComboboxDTO)(lcClass, Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PAT6", "CUSER_ID", "U1"))
        Assert.Equal("CAR MOTO", Codes(Of IPAT00100StreamingService, PAT00100Common.ComboboxDTO)(lcClass, Function(c) c.getCmbVehicleType(), "CPROPERTY_ID", "PAT6P", "CUSER_ID", "U1"))
        Assert.Equal("202402 202401", Codes(Of IPAT00100StreamingService, PAT00100Common.ComboboxDTO)(lcClass, Function(c) c.getParkingPeriodList(),
                                                                           "CPROPERTY_ID", "PAT6P", "CVEHICLE_TYPE", "CAR", "CTENANT_ID", "TA", "CUNIT_ID", "A"))
        Dim loUnits = Stream(Of IPAT00100StreamingService, PAT00100Common.PAT00100CommonDTO)(lcClass, Function(c) c.getCmbUnit(), "CPROPERTY_ID", "PAT6P", "CUSER_ID", "U1")
        Assert.Equal({"Unit A", "Unit B"}, loUnits.Select(Function(r) r.CUNIT_NAME))
        Dim loTenants = Stream(Of IPAT00100StreamingService, PAT00100Common.PAT00100CommonDTO)(lcClass, Function(c) c.getCmbTenant(),
                                                                                             "CPROPERTY_ID", "PAT6P", "CUNIT_ID", "B", "CUSER_ID", "U1")
        Assert.Equal({"Bob"}, loTenants.Select(Function(r) r.CTENANT_NAME))
        Assert.Empty(Stream(Of IPAT00100StreamingService, PAT00100Common.PAT00100CommonDTO)(lcClass, Function(c) c.getCmbUnit(), "CPROPERTY_ID", "PAT6P", "CUSER_ID", "U2"))
    End Sub

    <Fact>
    Public Sub ReportOfAPropertyAndPeriodCountsVehiclesAndFeesPerType()
        Parked("PAR1")
        Dim loRows = Stream(Of IPAR00100StreamingService, PAR00100Common.PAR00100CommonDTO)("PAR00100StreamingService", Function(c) c.getReport(),
                                                                                          "CPROPERTY_ID", "PAR1P", "CPERIOD", "202401")
        Assert.Equal({"Car 2 100"}, loRows.Select(Function(r) $"{r.CVEHICLE_TYPE_NAME} {r.NNO_OF_VEHICLE} {r.NTOTAL_PARKING_FEE:0}"))
        Assert.Equal("PAR1P", Codes(Of IPAR00100StreamingService, PAR00100Common.ComboboxDTO)("PAR00100StreamingService", Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PAR1", "CUSER_ID", "U1"))
    End Sub

    <Fact>
    Public Sub ReportOfAVehicleTypeListsItsVehiclesOfThePeriod()
        Parked("PAR2")
        Dim loRows = Stream(Of IPAR00200StreamingService, PAR00200Common.PAR00200CommonDTO)("PAR00200StreamingService", Function(c) c.getReport(),
                                                                                          "CPROPERTY_ID", "PAR2P", "CVEHICLE_TYPE", "CAR", "CPERIOD", "202401")
        Assert.Equal({"1 PN1 0", "2 PN2 100"}, loRows.Select(Function(r) $"{r.CPARKING_ID} {r.CPOLICE_NO} {r.NPARKING_FEE:0}"))
        Assert.Equal("PAR2P", Codes(Of IPAR00200StreamingService, PAR00200Common.ComboboxDTO)("PAR00200StreamingService", Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PAR2", "CUSER_ID", "U1"))
        Assert.Equal("CAR MOTO", Codes(Of IPAR00200StreamingService, PAR00200Common.ComboboxDTO)("PAR00200StreamingService", Function(c) c.getCmbVehicleType(), "CPROPERTY_ID", "PAR2P", "CUSER_ID", "U1"))
    End Sub

    <Fact>
    Public Sub ReportOverDatesTakesOneOrAllBuildingsUnitsAndTenants()
        Parked("PAR3")
        Dim lcClass = "PAR00300StreamingService"
        Dim Report = Function(pcFilter As String) String.Join(" ",
            Stream(Of IPAR00300StreamingService, PAR00300Common.PAR00300CommonDTO)(lcClass, Function(c) c.getReport(),
                {"CPROPERTY_ID", "PAR3P", "CUSER_ID", "U1", "CFROM_DATE", "20240115", "CTO_DATE", "20240220"}.Concat(pcFilter.Split(" "c)).ToArray()).Select(Function(r) r.CPARKING_ID))
        Assert.Equal("1 2 3 4", Report("LALL_BUILDING true LALL_UNIT true LALL_TENANT true"))
        Assert.Equal("4", Report("CBUILDING_ID B2 LALL_UNIT true LALL_TENANT true"))
        Assert.Equal("1 2 3", Report("LALL_BUILDING true CUNIT_ID A CTENANT_ID TA"))
        Assert.Equal("", Report("LALL_BUILDING true CUNIT_ID A CTENANT_ID TB"))

        Dim laKeys = {"CCOMPANY_ID", "PAR3", "CPROPERTY_ID", "PAR3P", "CBUILDING_ID", "B1", "CUNIT_ID", "A", "CUSER_ID", "U1"}
        Assert.Equal("PAR3P", Codes(Of IPAR00300StreamingService, PAR00300Common.ComboboxDTO)(lcClass, Function(c) c.GetCmbProperty(), laKeys))
        Assert.Equal("B1 B2", Codes(Of IPAR00300StreamingService, PAR00300Common.ComboboxDTO)(lcClass, Function(c) c.getCmbBuilding(), laKeys))
        Assert.Equal("A", Codes(Of IPAR00300StreamingService, PAR00300Common.ComboboxDTO)(lcClass, Function(c) c.getCmbUnit(), laKeys))
        Assert.Equal("TA", Codes(Of IPAR00300StreamingService, PAR00300Common.ComboboxDTO)(lcClass, Function(c) c.getCmbTenant(), laKeys))
    End Sub

End Class
