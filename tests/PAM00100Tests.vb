Imports PAM00100Back
Imports PAM00100Common

''' <summary>
''' Tests of the parking master services. Each test uses its own company code because all tests
''' share one database.
''' </summary>
Public Class PAM00100Tests

    ''' <summary>Stores the property pcProperty ("pcProperty name") of company pcCompany, seen by user U1.</summary>
    Friend Shared Sub Seen(pcCompany As String, pcProperty As String)
        ' The anonymous object's properties bind @CCOMPANY_ID and @CPROPERTY_ID in both inserts.
        Dim loKey = New With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcProperty}
        ' || concatenates text in the SQL, so property "PAM1P" is stored with the name "PAM1P
        ' name", which the parking setup test reads back.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CPROPERTY_ID || ' name')", loKey)
        ' Linking U1 puts the property into U1's lists and pick lists. PAM00200Tests reuses this
        ' seed.
        Sql("INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@CCOMPANY_ID, 'U1', @CPROPERTY_ID)", loKey)
    End Sub

    ''' <summary>
    ''' Streams a pick list and keeps only each row's CCODE.
    ''' </summary>
    Private Shared Function Combo(poCall As Func(Of IPAM00100StreamingService, Channels.Message), ParamArray paContext() As String) As IEnumerable(Of String)
        Return Stream(Of IPAM00100StreamingService, ComboboxDTO)("PAM00100StreamingService", poCall, paContext).Select(Function(r) r.CCODE)
    End Function

    <Fact>
    Public Sub ParkingSetupOfAPropertyIsSavedAndRead()
        Seen("PAM1", "PAM1P")
        Dim loClient = Client(Of IPAM00100Service)("PAM00100Service")
        Dim loSetup As New PAM00100DTO With {.CCOMPANY_ID = "PAM1", .CPROPERTY_ID = "PAM1P", .NPARKING_SLOT = 40, .CTERM_CONDITION = "No overnight parking"}
        loClient.Svc_R_Save(loSetup, eCRUDMode.AddMode)
        ' The read uses a key-only DTO, so both values come from storage: the name from the seeded
        ' PROPERTY row and the 40 from the add.
        Dim loRead = loClient.Svc_R_GetRecord(New PAM00100DTO With {.CCOMPANY_ID = "PAM1", .CPROPERTY_ID = "PAM1P"})
        Assert.Equal("PAM1P name 40", $"{loRead.CPROPERTY_NAME} {loRead.NPARKING_SLOT}")
    End Sub

    <Fact>
    Public Sub VehicleTypeIsSavedAndRead()
        Dim loClient = Client(Of IPAM00102Service)("PAM00102Service")
        Dim loType As New PAM00102DTO With {.CCOMPANY_ID = "PAM2", .CPROPERTY_ID = "PAM2P", .CVEHICLE_TYPE = "CAR", .CVEHICLE_TYPE_NAME = "Car", .LACTIVE = True}
        loClient.Svc_R_Save(loType, eCRUDMode.AddMode)
        Assert.Equal("Car", loClient.Svc_R_GetRecord(loType).CVEHICLE_TYPE_NAME)
    End Sub

    <Fact>
    Public Sub UnitTypeIsSavedAndRead()
        Dim loClient = Client(Of IPAM00103Service)("PAM00103Service")
        Dim loType As New PAM00103DTO With {.CCOMPANY_ID = "PAM3", .CPROPERTY_ID = "PAM3P", .CUNIT_TYPE = "OFF", .CUNIT_TYPE_NAME = "Office", .LACTIVE = True}
        loClient.Svc_R_Save(loType, eCRUDMode.AddMode)
        Assert.Equal("Office", loClient.Svc_R_GetRecord(loType).CUNIT_TYPE_NAME)
    End Sub

    <Fact>
    Public Sub ParkingPriceIsSavedListedAndDeleted()
        Seen("PAM4", "PAM4P")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES ('PAM4', 'PAM4P', 'CAR', 'Car'), ('PAM4', 'PAM4P', 'MOTO', 'Moto')")
        Sql("INSERT INTO PA_PARKING_PRICE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, NPRICE) VALUES ('PAM4', 'PAM4P', 'MOTO', 5)")
        Dim loClient = Client(Of IPAM00101Service)("PAM00101Service")
        Dim loPrice As New PAM00101DTO With {.CCOMPANY_ID = "PAM4", .CPROPERTY_ID = "PAM4P", .CVEHICLE_TYPE = "CAR", .NPRICE = 12.5D}
        ' The add returns the vehicle type name from the seeded PA_VEHICLE_TYPE row.
        Assert.Equal("Car", loClient.Svc_R_Save(loPrice, eCRUDMode.AddMode).CVEHICLE_TYPE_NAME)
        loPrice.NPRICE = 15
        loClient.Svc_R_Save(loPrice, eCRUDMode.EditMode)

        Dim loList = Stream(Of IPAM00100StreamingService, PAM00100CommonDTO)("PAM00100StreamingService", Function(c) c.getParkingPriceList(),
                                                                            "CPROPERTY_ID", "PAM4P", "CUSER_ID", "U1")
        ' The list mixes the edited CAR price of 15 with MOTO's seeded price of 5, ordered Car
        ' before Moto.
        Assert.Equal({"Car 15", "Moto 5"}, loList.Select(Function(r) $"{r.CVEHICLE_TYPE_NAME} {r.NPRICE}"))
        loClient.Svc_R_Delete(loPrice)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loPrice)))
    End Sub

    <Fact>
    Public Sub PickListsHoldWhatTheUserSeesAndActiveVehicleTypes()
        Seen("PAM5", "PAM5A")
        ' PAM5C has no USER_PROPERTY row, so it must not appear in U1's property list.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID) VALUES ('PAM5', 'PAM5C')")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, LACTIVE) VALUES ('PAM5', 'PAM5A', 'CAR', 1), ('PAM5', 'PAM5A', 'BUS', 0)")

        Assert.Equal({"PAM5A"}, Combo(Function(c) c.GetCmbProperty(), "CCOMPANY_ID", "PAM5", "CUSER_ID", "U1"))
        ' BUS is inactive, so only CAR is listed.
        Assert.Equal({"CAR"}, Combo(Function(c) c.getCmbVehicleType(), "CPROPERTY_ID", "PAM5A", "CUSER_ID", "U1"))
        ' U2 sees no property, so the same call yields nothing.
        Assert.Empty(Combo(Function(c) c.getCmbVehicleType(), "CPROPERTY_ID", "PAM5A", "CUSER_ID", "U2"))
    End Sub

End Class
