Imports PAM00200Back
Imports PAM00200Common

Public Class PAM00200Tests

    Private Shared Function Quota(pcCompany As String, pcQuota As String, Optional pcUnitType As String = Nothing) As PAM00200DTO
        Return New PAM00200DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CQUOTA_ID = pcQuota, .CQUOTA_NAME = pcQuota & " quota",
                                     .LACTIVE = True, .CUNIT_TYPE = pcUnitType}
    End Function

    Private Shared Function Line(pcCompany As String, pcQuota As String, pcType As String) As PAM00202DTO
        Return New PAM00202DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CQUOTA_ID = pcQuota, .CVEHICLE_TYPE = pcType, .NQUOTA = 2}
    End Function

    Private Shared Function List(poCall As Func(Of IPAM00200StreamingService, Channels.Message), ParamArray paContext() As String) As List(Of PAM00200CommonDTO)
        Return Stream(Of IPAM00200StreamingService, PAM00200CommonDTO)("PAM00200StreamingService", poCall, paContext)
    End Function

    <Fact>
    Public Sub QuotaIsSavedReadAndDeletedWithItsLines()
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        Dim loQuota = Quota("PAQ1", "Q1")
        loClient.Svc_R_Save(loQuota, eCRUDMode.AddMode)
        loQuota.CQUOTA_NAME = "Renamed"
        loClient.Svc_R_Save(loQuota, eCRUDMode.EditMode)
        Assert.Equal("Renamed", loClient.Svc_R_GetRecord(loQuota).CQUOTA_NAME)
        Client(Of IPAM00202Service)("PAM00202Service").Svc_R_Save(Line("PAQ1", "Q1", "CAR"), eCRUDMode.AddMode)

        loClient.Svc_R_Delete(loQuota)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loQuota)))
        Assert.Contains("not found", Fault(Sub() Client(Of IPAM00202Service)("PAM00202Service").Svc_R_GetRecord(Line("PAQ1", "Q1", "CAR"))))
    End Sub

    <Fact>
    Public Sub QuotaIsMadeInactiveAndActiveButNotTwice()
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        Dim loQuota = Quota("PAQ2", "Q1")
        loClient.Svc_R_Save(loQuota, eCRUDMode.AddMode)

        loQuota.LACTIVE = False
        loClient.doActiveInactiveQuota(loQuota)
        Assert.False(loClient.Svc_R_GetRecord(loQuota).LACTIVE)
        Assert.Contains("already inactive", Fault(Sub() loClient.doActiveInactiveQuota(loQuota)))
        loQuota.LACTIVE = True
        loClient.doActiveInactiveQuota(loQuota)
        Assert.True(loClient.Svc_R_GetRecord(loQuota).LACTIVE)
        Assert.Contains("not found", Fault(Sub() loClient.doActiveInactiveQuota(Quota("PAQ2", "Q9"))))
    End Sub

    <Fact>
    Public Sub QuotaLineIsSavedListedAndDeleted()
        PAM00100Tests.Seen("PAQ3", "PAQ3P")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES ('PAQ3', 'PAQ3P', 'CAR', 'Car')")
        Dim loClient = Client(Of IPAM00202Service)("PAM00202Service")
        Dim loLine = Line("PAQ3", "Q1", "CAR")

        loClient.Svc_R_Save(loLine, eCRUDMode.AddMode)
        loLine.NQUOTA = 3
        Assert.Equal(3, loClient.Svc_R_Save(loLine, eCRUDMode.EditMode).NQUOTA)
        Dim loRows = List(Function(c) c.getQuotaVehicleTypeList(), "CPROPERTY_ID", "PAQ3P", "CQUOTA_ID", "Q1", "CUSER_ID", "U1")
        Assert.Equal({"Car 3"}, loRows.Select(Function(r) $"{r.CVEHICLE_TYPE_NAME} {r.NQUOTA}"))
        loClient.Svc_R_Delete(loLine)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loLine)))
    End Sub

    <Fact>
    Public Sub UnitTypeIsAssignedToOneQuotaOnly()
        PAM00100Tests.Seen("PAQ4", "PAQ4P")
        Sql("INSERT INTO PA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CUNIT_TYPE, CUNIT_TYPE_NAME, LACTIVE) VALUES " &
            "('PAQ4', 'PAQ4P', 'OFF', 'Office', 1), ('PAQ4', 'PAQ4P', 'SHOP', 'Shop', 1), ('PAQ4', 'PAQ4P', 'OLD', 'Old', 0)")
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        loClient.Svc_R_Save(Quota("PAQ4", "Q1"), eCRUDMode.AddMode)
        loClient.Svc_R_Save(Quota("PAQ4", "Q2"), eCRUDMode.AddMode)

        loClient.doAssignUnitType(Quota("PAQ4", "Q1", "OFF"))
        Dim laContext = {"CPROPERTY_ID", "PAQ4P", "CQUOTA_ID", "Q1", "CUSER_ID", "U1"}
        Assert.Equal({"Office"}, List(Function(c) c.getQuotaUnitTypeList(), laContext).Select(Function(r) r.CUNIT_TYPE_NAME))
        Assert.Equal({"SHOP"}, List(Function(c) c.getAvailableUnitTypeList(), laContext).Select(Function(r) r.CUNIT_TYPE))
        Assert.Contains("not available", Fault(Sub() loClient.doAssignUnitType(Quota("PAQ4", "Q2", "OFF"))))
        Assert.Contains("not available", Fault(Sub() loClient.doAssignUnitType(Quota("PAQ4", "Q2", "OLD"))))
        Assert.Contains("not found", Fault(Sub() loClient.doAssignUnitType(Quota("PAQ4", "Q9", "SHOP"))))
    End Sub

    <Fact>
    Public Sub QuotaListAndPickListsAreThoseOfThePropertyTheUserSees()
        PAM00100Tests.Seen("PAQ5", "PAQ5P")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES ('PAQ5', 'PAQ5P', 'CAR', 'Car')")
        Sql("INSERT INTO PA_QUOTA (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CQUOTA_NAME, LACTIVE) VALUES ('PAQ5', 'PAQ5P', 'Q1', 'Tower', 1), ('PAQ5', 'PAQ5P', 'Q2', 'Mall', 0)")

        Assert.Equal({"Tower", "Mall"}, List(Function(c) c.getQuotaList(), "CPROPERTY_ID", "PAQ5P", "CUSER_ID", "U1").Select(Function(r) r.CQUOTA_NAME))
        Assert.Empty(List(Function(c) c.getQuotaList(), "CPROPERTY_ID", "PAQ5P", "CUSER_ID", "U2"))
        Dim loProperties = Stream(Of IPAM00200StreamingService, ComboboxDTO)("PAM00200StreamingService", Function(c) c.GetCmbProperty(),
                                                                            "CCOMPANY_ID", "PAQ5", "CUSER_ID", "U1")
        Assert.Equal({"PAQ5P"}, loProperties.Select(Function(r) r.CCODE))
        Dim loTypes = Stream(Of IPAM00200StreamingService, ComboboxDTO)("PAM00200StreamingService", Function(c) c.getCmbVehicleType(),
                                                                       "CPROPERTY_ID", "PAQ5P", "CUSER_ID", "U1")
        Assert.Equal({"Car"}, loTypes.Select(Function(r) r.CNAME))
    End Sub

End Class
