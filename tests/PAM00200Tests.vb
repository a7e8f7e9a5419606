Imports PAM00200Back
Imports PAM00200Common

Public Class PAM00200Tests

    ''' <summary>
    ''' Builds an active quota DTO at property pcCompany &amp; "P", with an optional unit type for
    ''' doAssignUnitType. For example, ("PAQ4", "Q1", "OFF") gives property PAQ4P.
    ''' </summary>
    Private Shared Function Quota(pcCompany As String, pcQuota As String, Optional pcUnitType As String = Nothing) As PAM00200DTO
        Return New PAM00200DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CQUOTA_ID = pcQuota, .LACTIVE = True, .CUNIT_TYPE = pcUnitType}
    End Function

    ''' <summary>
    ''' Builds a line of quota Q1 for vehicle type CAR with a quota of 2, at property pcCompany
    ''' &amp; "P".
    ''' </summary>
    Private Shared Function Line(pcCompany As String) As PAM00202DTO
        Return New PAM00202DTO With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CQUOTA_ID = "Q1", .CVEHICLE_TYPE = "CAR", .NQUOTA = 2}
    End Function

    ''' <summary>
    ''' Streams a list whose company context is fixed to PAQ5, with quota Q1 and user U1 unless
    ''' pcUser is given. Only the property varies between callers.
    ''' </summary>
    Private Shared Function List(Of T)(poCall As Func(Of IPAM00200StreamingService, Channels.Message), pcProperty As String, Optional pcUser As String = "U1") As List(Of T)
        Return Stream(Of IPAM00200StreamingService, T)("PAM00200StreamingService", poCall, "CCOMPANY_ID", "PAQ5", "CPROPERTY_ID", pcProperty,
                                                       "CQUOTA_ID", "Q1", "CUSER_ID", pcUser)
    End Function

    <Fact>
    Public Sub QuotaIsSavedReadAndDeletedWithItsLines()
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        Dim loQuota = Quota("PAQ1", "Q1")
        loQuota.CQUOTA_NAME = "Tower"
        loClient.Svc_R_Save(loQuota, eCRUDMode.AddMode)
        Assert.Equal("Tower", loClient.Svc_R_GetRecord(loQuota).CQUOTA_NAME)
        Dim loLines = Client(Of IPAM00202Service)("PAM00202Service")
        loLines.Svc_R_Save(Line("PAQ1"), eCRUDMode.AddMode)

        ' Deleting the quota is expected to remove its line as well, so the line saved above must
        ' then read as not found.
        loClient.Svc_R_Delete(loQuota)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loQuota)))
        Assert.Contains("not found", Fault(Sub() loLines.Svc_R_GetRecord(Line("PAQ1"))))
    End Sub

    <Fact>
    Public Sub QuotaIsMadeInactiveButNotTwice()
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        Dim loQuota = Quota("PAQ2", "Q1")
        loClient.Svc_R_Save(loQuota, eCRUDMode.AddMode)
        loQuota.LACTIVE = False
        ' With LACTIVE set to False, doActiveInactiveQuota is expected to make the stored quota
        ' inactive.
        loClient.doActiveInactiveQuota(loQuota)
        Assert.False(loClient.Svc_R_GetRecord(loQuota).LACTIVE)
        ' Repeating the call on an already inactive quota faults with "already inactive". Q9 was
        ' never added, so it faults with "not found".
        Assert.Contains("already inactive", Fault(Sub() loClient.doActiveInactiveQuota(loQuota)))
        Assert.Contains("not found", Fault(Sub() loClient.doActiveInactiveQuota(Quota("PAQ2", "Q9"))))
    End Sub

    <Fact>
    Public Sub QuotaLineIsSavedListedAndDeleted()
        PAM00100Tests.Seen("PAQ3", "PAQ3P")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME) VALUES ('PAQ3', 'PAQ3P', 'CAR', 'Car')")
        Dim loClient = Client(Of IPAM00202Service)("PAM00202Service")
        Dim loLine = Line("PAQ3")
        loClient.Svc_R_Save(loLine, eCRUDMode.AddMode)

        ' The vehicle type name comes from the seeded PA_VEHICLE_TYPE row, which gives "Car 2".
        Dim loRows = List(Of PAM00200CommonDTO)(Function(c) c.getQuotaVehicleTypeList(), "PAQ3P")
        Assert.Equal({"Car 2"}, loRows.Select(Function(r) $"{r.CVEHICLE_TYPE_NAME} {r.NQUOTA}"))
        loClient.Svc_R_Delete(loLine)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loLine)))
    End Sub

    <Fact>
    Public Sub UnitTypeIsAssignedToOneQuotaOnly()
        PAM00100Tests.Seen("PAQ4", "PAQ4P")
        Sql("INSERT INTO PA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CUNIT_TYPE, CUNIT_TYPE_NAME, LACTIVE) VALUES " &
            "('PAQ4', 'PAQ4P', 'OFF', 'Office', 1), ('PAQ4', 'PAQ4P', 'SHOP', 'Shop', 1)")
        Dim loClient = Client(Of IPAM00200Service)("PAM00200Service")
        loClient.Svc_R_Save(Quota("PAQ4", "Q1"), eCRUDMode.AddMode)
        loClient.Svc_R_Save(Quota("PAQ4", "Q2"), eCRUDMode.AddMode)

        ' OFF is assigned to Q1. Afterwards Q1 lists Office, and only SHOP remains available.
        loClient.doAssignUnitType(Quota("PAQ4", "Q1", "OFF"))
        Assert.Equal({"Office"}, List(Of PAM00200CommonDTO)(Function(c) c.getQuotaUnitTypeList(), "PAQ4P").Select(Function(r) r.CUNIT_TYPE_NAME))
        Assert.Equal({"SHOP"}, List(Of PAM00200CommonDTO)(Function(c) c.getAvailableUnitTypeList(), "PAQ4P").Select(Function(r) r.CUNIT_TYPE))
        ' Q1 already holds OFF, so giving it to Q2 is refused with "not available".
        Assert.Contains("not available", Fault(Sub() loClient.doAssignUnitType(Quota("PAQ4", "Q2", "OFF"))))
        ' SHOP is still available, so this fault can only come from the missing quota Q9.
        Assert.Contains("not found", Fault(Sub() loClient.doAssignUnitType(Quota("PAQ4", "Q9", "SHOP"))))
    End Sub

    <Fact>
    Public Sub QuotaListAndPickListsAreThoseOfThePropertyTheUserSees()
        PAM00100Tests.Seen("PAQ5", "PAQ5P")
        Sql("INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE) VALUES ('PAQ5', 'PAQ5P', 'CAR')")
        Sql("INSERT INTO PA_QUOTA (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID) VALUES ('PAQ5', 'PAQ5P', 'Q1'), ('PAQ5', 'PAQ5P', 'Q2')")

        Assert.Equal({"Q1", "Q2"}, List(Of PAM00200CommonDTO)(Function(c) c.getQuotaList(), "PAQ5P").Select(Function(r) r.CQUOTA_ID))
        ' U2 is not linked to PAQ5P, so the same list comes back empty.
        Assert.Empty(List(Of PAM00200CommonDTO)(Function(c) c.getQuotaList(), "PAQ5P", "U2"))
        ' The property is passed as an empty string, and the pick list still returns PAQ5P, the
        ' property U1 sees.
        Assert.Equal({"PAQ5P"}, List(Of ComboboxDTO)(Function(c) c.GetCmbProperty(), "").Select(Function(r) r.CCODE))
        Assert.Equal({"CAR"}, List(Of ComboboxDTO)(Function(c) c.getCmbVehicleType(), "PAQ5P").Select(Function(r) r.CCODE))
    End Sub

End Class
