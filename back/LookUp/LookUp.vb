Imports IXVEVIKBack
Imports BIMASAKTI_LookUpCommon

Namespace BIMASAKTI_LookUpCommon

    ''' <summary>A geography row: its code, its parent's code and its name in the language asked for.</summary>
    Public Class RFT_GET_GSB_GEOGRAPHY_INFODTO
        Public Property CCODE As String
        Public Property CPARENT_CODE As String
        Public Property CNAME As String
    End Class

    Public Class LookUpUnitListDTO
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CUNIT_NAME As String
        Public Property CTENANT_ID As String
    End Class

    Public Class LookUpAllUnitListDTO
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CUNIT_NAME As String
    End Class

    Public Class LookUpFacilityListDTO
        Public Property CFACILITY_ID As String
        Public Property CFACILITY_NAME As String
        Public Property LACTIVE As Boolean
    End Class

    Public Class LookUpVenueListDTO
        Public Property CFACILITY_ID As String
        Public Property CVENUE_ID As String
        Public Property CVENUE_NAME As String
        Public Property LACTIVE As Boolean
    End Class

End Namespace

Namespace BIMASAKTI_LookUpBack

    Public Class ParameterDTO
        Public Property CCODE As String
        Public Property LWITH_CHILD As Boolean
        Public Property CLANG_ID As String
    End Class

    ''' <summary>Named by the contract's Dummy operation only.</summary>
    Public Class cmbBoxDTO
    End Class

    Public Class LookUpUnitDTO
        Public Property CPROPERTY_ID As String
        Public Property CTENANT_ID As String
        Public Property CLANG_ID As String
    End Class

    Public Class LookUpAllUnitDTO
        Public Property CPROPERTY_ID As String
    End Class

    Public Class LookUpFacilityDTO
        Public Property CPROPERTY_ID As String
        Public Property CPROGRAM_ID As String
        Public Property CLANG_ID As String
        Public Property LACTIVE As Boolean
    End Class

    Public Class LookUpVenueDTO
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CLANG_ID As String
        Public Property CPROGRAM_ID As String
        Public Property LACTIVE As Boolean
    End Class

    Public Class BIMASAKTI_LookUpCLS

        Private Const SELECT_UNIT As String = "SELECT U.CBUILDING_ID, U.CFLOOR_ID, U.CUNIT_ID, U.CUNIT_NAME"

        ''' <summary>The geography row of the code, and the rows directly under it when LWITH_CHILD.</summary>
        Public Function RFT_GET_GSB_GEOGRAPHY_INFO(poParam As ParameterDTO) As List(Of RFT_GET_GSB_GEOGRAPHY_INFODTO)
            Return DbHelper.Query(Of RFT_GET_GSB_GEOGRAPHY_INFODTO)(
                "SELECT CCODE, CPARENT_CODE, CNAME FROM GSB_GEOGRAPHY WHERE CLANG_ID = @CLANG_ID " &
                "AND (CCODE = @CCODE OR (@LWITH_CHILD AND CPARENT_CODE = @CCODE)) ORDER BY CCODE <> @CCODE, CCODE", poParam)
        End Function

        ''' <summary>The units of the property that the tenant occupies.</summary>
        Public Function getLookUpUnit(poParam As LookUpUnitDTO) As List(Of LookUpUnitListDTO)
            Return DbHelper.Query(Of LookUpUnitListDTO)(SELECT_UNIT & ", T.CTENANT_ID FROM UNIT U JOIN TENANT T ON T.CCOMPANY_ID = U.CCOMPANY_ID " &
                "AND T.CPROPERTY_ID = U.CPROPERTY_ID AND T.CBUILDING_ID = U.CBUILDING_ID AND T.CFLOOR_ID = U.CFLOOR_ID AND T.CUNIT_ID = U.CUNIT_ID " &
                "WHERE U.CPROPERTY_ID = @CPROPERTY_ID AND T.CTENANT_ID = @CTENANT_ID ORDER BY U.CBUILDING_ID, U.CFLOOR_ID, U.CUNIT_ID", poParam)
        End Function

        Public Function getLookUpAllUnit(poParam As LookUpAllUnitDTO) As List(Of LookUpAllUnitListDTO)
            Return DbHelper.Query(Of LookUpAllUnitListDTO)(SELECT_UNIT & " FROM UNIT U WHERE U.CPROPERTY_ID = @CPROPERTY_ID " &
                "ORDER BY U.CBUILDING_ID, U.CFLOOR_ID, U.CUNIT_ID", poParam)
        End Function

        ''' <summary>The facilities of the property; only the active ones when LACTIVE.</summary>
        Public Function getLookUpFacility(poParam As LookUpFacilityDTO) As List(Of LookUpFacilityListDTO)
            Return DbHelper.Query(Of LookUpFacilityListDTO)("SELECT CFACILITY_ID, CFACILITY_NAME, LACTIVE FROM BF_FACILITY " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND (NOT @LACTIVE OR LACTIVE = 1) ORDER BY CFACILITY_ID", poParam)
        End Function

        ''' <summary>The venues of the facility CFACILITY_CODE; only the active ones when LACTIVE.</summary>
        Public Function getLookUpVenue(poParam As LookUpVenueDTO) As List(Of LookUpVenueListDTO)
            Return DbHelper.Query(Of LookUpVenueListDTO)("SELECT CFACILITY_ID, CVENUE_ID, CVENUE_NAME, LACTIVE FROM BF_VENUE " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_ID = @CFACILITY_CODE AND (NOT @LACTIVE OR LACTIVE = 1) ORDER BY CVENUE_ID", poParam)
        End Function

    End Class

End Namespace
