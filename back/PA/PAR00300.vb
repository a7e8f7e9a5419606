Imports IXVEVIKBack
Imports PAM00100Back
Imports PAT00100Back

Namespace PAR00300Common

    ''' <summary>
    ''' Same shape as PAM00100Common.ComboboxDTO; it carries the property, building, unit and tenant
    ''' pick-lists.
    ''' </summary>
    Public Class ComboboxDTO
        Inherits PAM00100Common.ComboboxDTO
    End Class

    ''' <summary>A line of the report: one registered vehicle.</summary>
    Public Class PAR00300CommonDTO
        Inherits PAT00100Common.PAT00100CommonDTO
    End Class

End Namespace

Namespace PAR00300Back

    ''' <summary>
    ''' The parameters of the report: a property, the dates (yyyyMMdd) whose months it covers, and a building, unit and
    ''' tenant, each one (its id) or all (its LALL_ flag).
    ''' </summary>
    Public Class PAR00300DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' When a LALL_ flag is True its id is ignored, since getReport tests the flag OR the id.
        ''' </summary>
        Public Property LALL_BUILDING As Boolean
        Public Property CBUILDING_ID As String
        Public Property LALL_UNIT As Boolean
        Public Property CUNIT_ID As String
        Public Property LALL_TENANT As Boolean
        Public Property CTENANT_ID As String
        ''' <summary>
        ''' Only the first six characters (yyyyMM) of each date are used, so the day part has no
        ''' effect.
        ''' </summary>
        Public Property CFROM_DATE As String
        Public Property CTO_DATE As String
    End Class

    Public Class PAR00300CLS

        Public Function GetCmbProperty(poParam As PAR00300DTO) As List(Of PAR00300Common.ComboboxDTO)
            Return DbHelper.Query(Of PAR00300Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        ''' <summary>The vehicles registered for a month the dates reach, in the building, unit and tenant chosen.</summary>
        Public Function getReport(poParam As PAR00300DTO) As List(Of PAR00300Common.PAR00300CommonDTO)
            ' USER_SEES sits between PARKING_ROWS and clauses that begin with AND, so it must
            ' supply the WHERE. The building test reads N.CBUILDING_ID from the UNIT join, so a
            ' registration without a matching UNIT row shows only when LALL_BUILDING is True.
            ' Example: CFROM_DATE 20240115 and CTO_DATE 20240303 give periods 202401 to 202403,
            ' with whole months included.
            Return DbHelper.Query(Of PAR00300Common.PAR00300CommonDTO)(PAT00100CLS.PARKING_ROWS & PAM00100CLS.USER_SEES &
                "AND (@LALL_BUILDING OR N.CBUILDING_ID = @CBUILDING_ID) AND (@LALL_UNIT OR X.CUNIT_ID = @CUNIT_ID) " &
                "AND (@LALL_TENANT OR X.CTENANT_ID = @CTENANT_ID) AND X.CPERIOD BETWEEN SUBSTR(@CFROM_DATE, 1, 6) AND SUBSTR(@CTO_DATE, 1, 6) " &
                "ORDER BY X.CPERIOD, X.CUNIT_ID, X.CPARKING_ID", poParam)
        End Function

        Public Function getCmbBuilding(poParam As PAR00300DTO) As List(Of PAR00300Common.ComboboxDTO)
            ' The aliases CCODE and CNAME fill the ComboboxDTO; like each pick-list here, it adds
            ' its conditions after USER_SEES.
            Return DbHelper.Query(Of PAR00300Common.ComboboxDTO)("SELECT X.CBUILDING_ID AS CCODE, X.CBUILDING_NAME AS CNAME FROM BUILDING X " &
                PAM00100CLS.USER_SEES & "AND X.CCOMPANY_ID = @CCOMPANY_ID ORDER BY X.CBUILDING_ID", poParam)
        End Function

        Public Function getCmbUnit(poParam As PAR00300DTO) As List(Of PAR00300Common.ComboboxDTO)
            ' Lists units of the building CBUILDING_ID only, so the building must be chosen first.
            Return DbHelper.Query(Of PAR00300Common.ComboboxDTO)("SELECT X.CUNIT_ID AS CCODE, X.CUNIT_NAME AS CNAME FROM UNIT X " &
                PAM00100CLS.USER_SEES & "AND X.CCOMPANY_ID = @CCOMPANY_ID AND X.CBUILDING_ID = @CBUILDING_ID ORDER BY X.CUNIT_ID", poParam)
        End Function

        Public Function getCmbTenant(poParam As PAR00300DTO) As List(Of PAR00300Common.ComboboxDTO)
            ' Needs both CBUILDING_ID and CUNIT_ID, so it follows the building choice and then the
            ' unit choice.
            Return DbHelper.Query(Of PAR00300Common.ComboboxDTO)("SELECT X.CTENANT_ID AS CCODE, X.CTENANT_NAME AS CNAME FROM TENANT X " &
                PAM00100CLS.USER_SEES & "AND X.CCOMPANY_ID = @CCOMPANY_ID AND X.CBUILDING_ID = @CBUILDING_ID AND X.CUNIT_ID = @CUNIT_ID " &
                "ORDER BY X.CTENANT_ID", poParam)
        End Function

    End Class

End Namespace
