Imports BIMASAKTI_LookUpCommon

''' <summary>
''' Tests of the lookup streaming service. Each test seeds rows under its own codes (LK, LK1, LKP1,
''' LKP3), because Harness starts the host once and every test shares one database.
''' </summary>
Public Class LookUpTests

    ''' <summary>
    ''' Wraps Harness.Stream for this one service, so each test passes only the call and its context
    ''' as name/value pairs. An odd number of context strings makes Harness.Reply index one past the
    ''' end.
    ''' </summary>
    Private Shared Function LookUp(Of TRow)(poCall As Func(Of IBIMASAKTI_LookUpStreamingService, Channels.Message), ParamArray paContext() As String) As List(Of TRow)
        Return Stream(Of IBIMASAKTI_LookUpStreamingService, TRow)("BIMASAKTI_LookUpStreamingService", poCall, paContext)
    End Function

    <Fact>
    Public Sub GeographyComesWithItsChildrenWhenAsked()
        Sql("INSERT INTO GSB_GEOGRAPHY (CLANG_ID, CCODE, CPARENT_CODE, CNAME) VALUES ('LK', 'LKID', NULL, 'Indonesia'), " &
            "('LK', 'LKJK', 'LKID', 'Jakarta'), ('LK', 'LKBL', 'LKID', 'Bali'), ('LK', 'LKJS', 'LKJK', 'South Jakarta')")

        ' Without LWITH_CHILD, only the row whose code is CCODE comes back, so Indonesia is
        ' returned alone.
        Dim loAlone = LookUp(Of RFT_GET_GSB_GEOGRAPHY_INFODTO)(Function(c) c.RFT_GET_GSB_GEOGRAPHY_INFO(), "CCODE", "LKID", "CLANG_ID", "LK")
        Assert.Equal({"Indonesia"}, loAlone.Select(Function(r) r.CNAME))
        ' With LWITH_CHILD, the direct children LKJK and LKBL follow the parent, and the
        ' grandchild LKJS (whose parent is LKJK) is left out. The expected order puts LKBL before
        ' LKJK, although Jakarta was inserted first.
        Dim loWithChild = LookUp(Of RFT_GET_GSB_GEOGRAPHY_INFODTO)(Function(c) c.RFT_GET_GSB_GEOGRAPHY_INFO(), "CCODE", "LKID", "LWITH_CHILD", "true", "CLANG_ID", "LK")
        Assert.Equal({"LKID", "LKBL", "LKJK"}, loWithChild.Select(Function(r) r.CCODE))
    End Sub

    <Fact>
    Public Sub UnitsOfThePropertyAndOfOneTenant()
        Sql("INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME) VALUES " &
            "('LK1', 'LKP1', 'B1', 'F1', 'U1', 'Unit 1'), ('LK1', 'LKP1', 'B1', 'F1', 'U2', 'Unit 2'), ('LK1', 'LKP2', 'B1', 'F1', 'U9', 'Other')")
        Sql("INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES ('LK1', 'LKP1', 'T1', 'Ann', 'B1', 'F1', 'U2')")

        ' U9 belongs to LKP2, so only U1 and U2 of LKP1 are expected.
        Dim loAll = LookUp(Of LookUpAllUnitListDTO)(Function(c) c.getLookUpAllUnit(), "CPROPERTY_ID", "LKP1")
        Assert.Equal({"U1", "U2"}, loAll.Select(Function(r) r.CUNIT_ID))
        ' T1 occupies U2, so the tenant lookup narrows the property's units to that one name.
        Dim loTenant = LookUp(Of LookUpUnitListDTO)(Function(c) c.getLookUpUnit(), "CPROPERTY_ID", "LKP1", "CTENANT_ID", "T1", "CLANG_ID", "EN")
        Assert.Equal({"Unit 2"}, loTenant.Select(Function(r) r.CUNIT_NAME))
    End Sub

    <Fact>
    Public Sub FacilitiesAndVenuesAreAllOrOnlyTheActiveOnes()
        Sql("INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, LACTIVE) VALUES ('LKP3', 'POOL', 'Pool', 1), ('LKP3', 'GYM', 'Gym', 0)")
        Sql("INSERT INTO BF_VENUE (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CVENUE_NAME, LACTIVE) VALUES " &
            "('LKP3', 'POOL', 'V1', 'Main pool', 1), ('LKP3', 'POOL', 'V2', 'Kids pool', 0), ('LKP3', 'GYM', 'V3', 'Hall', 1)")

        ' With no LACTIVE context, both facilities are returned, ordered GYM before POOL although
        ' POOL was inserted first.
        Dim loAll = LookUp(Of LookUpFacilityListDTO)(Function(c) c.getLookUpFacility(), "CPROPERTY_ID", "LKP3")
        Assert.Equal({"GYM", "POOL"}, loAll.Select(Function(r) r.CFACILITY_ID))
        Dim loActive = LookUp(Of LookUpFacilityListDTO)(Function(c) c.getLookUpFacility(), "CPROPERTY_ID", "LKP3", "LACTIVE", "true")
        Assert.Equal({"POOL"}, loActive.Select(Function(r) r.CFACILITY_ID))
        ' V3 belongs to GYM, so only POOL's venues come back, and the inactive V2 is included.
        Dim loVenues = LookUp(Of LookUpVenueListDTO)(Function(c) c.getLookUpVenue(), "CPROPERTY_ID", "LKP3", "CFACILITY_CODE", "POOL")
        Assert.Equal({"V1", "V2"}, loVenues.Select(Function(r) r.CVENUE_ID))
        Dim loActiveVenues = LookUp(Of LookUpVenueListDTO)(Function(c) c.getLookUpVenue(), "CPROPERTY_ID", "LKP3", "CFACILITY_CODE", "POOL", "LACTIVE", "true")
        Assert.Equal({"Main pool"}, loActiveVenues.Select(Function(r) r.CVENUE_NAME))
    End Sub

End Class
