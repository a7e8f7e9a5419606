Imports IXVEVIKBack
Imports BLR00100Common
Imports BLT00100Back

Namespace BLR00100Common

    Public Class ComboboxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A report row: one person of a living permit, with the age reached today.</summary>
    Public Class BLR00100CommonDTO
        ''' <summary>
        ''' Columns of the report row, filled by getReport.
        ''' </summary>
        Public Property CBUILDING_ID As String
        Public Property CUNIT_ID As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CREF_NO As String
        Public Property CMEMBER_NAME As String
        Public Property CGENDER As String
        Public Property CNATIONALITY As String
        ''' <summary>
        ''' Whole years, computed in getReport from the stored yyyyMMdd birth date and today's date.
        ''' </summary>
        Public Property IAGE As Integer
    End Class

End Namespace

Namespace BLR00100Back

    ''' <summary>
    ''' The FROM/TO pairs are inclusive bounds (SQL BETWEEN). IAGE_FROM and IAGE_TO apply only when
    ''' LAGE is set. CREPORT_TYPE is compared with the permit's CTRANS_STATUS.
    ''' </summary>
    Public Class BLR00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CBUILDING_ID_FROM As String
        Public Property CBUILDING_ID_TO As String
        Public Property CNATIONALITY_FROM As String
        Public Property CNATIONALITY_TO As String
        Public Property IAGE_FROM As Integer
        Public Property IAGE_TO As Integer
        Public Property CGENDER As String
        Public Property CREPORT_TYPE As String
        Public Property LAGE As Boolean
    End Class

    Public Class BLR00100CLS

        ''' <summary>The company's properties the user sees.</summary>
        Public Function GetCmbProperty(poParam As BLR00100DTO) As List(Of ComboboxDTO)
            Return DbHelper.Query(Of ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function getCmbBuilding(poParam As BLR00100DTO) As List(Of ComboboxDTO)
            ' Reuses BLT00100's building query, so both screens list the same buildings; it reads
            ' only CPROPERTY_ID from poParam.
            Return DbHelper.Query(Of ComboboxDTO)(BLT00100CLS.SELECT_BUILDING, poParam)
        End Function

        Public Function getCmbGender(pcPropertyID As String) As List(Of ComboboxDTO)
            ' The code set is chosen by its class alone and comes back in English; the property is
            ' not used to pick it.
            Return BLT00100CLS.CodeList(Of ComboboxDTO)("GENDER")
        End Function

        Public Function getCmbNationality(pcPropertyID As String) As List(Of ComboboxDTO)
            Return BLT00100CLS.CodeList(Of ComboboxDTO)("NATIONALITY")
        End Function

        ''' <summary>
        ''' The people of the property's living permits whose status is the report type (a BLT00100 permit status: 20 the
        ''' residents, 30 those moved out), in the building and nationality ranges, of the gender (any when empty) and, when
        ''' LAGE, of an age in the age range.
        ''' </summary>
        Public Function getReport(poParam As BLR00100DTO) As List(Of BLR00100CommonDTO)
            ' The inner query computes IAGE as the difference of two yyyyMMdd numbers divided by
            ' 10000 in integer arithmetic. For birth date 19900615 on 20240614 that is 339999 /
            ' 10000 = 33, and on 20240615 it is 340000 / 10000 = 34, so the age rises on the
            ' birthday itself. The outer WHERE drops the age range when LAGE is False. A Nothing
            ' bound makes BETWEEN unknown and excludes every row, and a member with no birth date
            ' has a null IAGE, so it is dropped only when LAGE is set.
            Return DbHelper.Query(Of BLR00100CommonDTO)(
                "SELECT * FROM (SELECT P.CBUILDING_ID, P.CUNIT_ID, P.CTENANT_ID, T.CTENANT_NAME, P.CREF_NO, M.CMEMBER_NAME, M.CGENDER, M.CNATIONALITY, " &
                "(CAST(strftime('%Y%m%d', 'now') AS INTEGER) - CAST(M.CBIRTH_DATE AS INTEGER)) / 10000 AS IAGE " &
                "FROM LIVING_PERMIT P JOIN LIVING_PERMIT_MEMBER M ON M.CPROPERTY_ID = P.CPROPERTY_ID AND M.CREF_NO = P.CREF_NO " &
                "LEFT JOIN TENANT T ON T.CPROPERTY_ID = P.CPROPERTY_ID AND T.CTENANT_ID = P.CTENANT_ID " &
                "WHERE P.CPROPERTY_ID = @CPROPERTY_ID AND P.CTRANS_STATUS = @CREPORT_TYPE " &
                "AND P.CBUILDING_ID BETWEEN @CBUILDING_ID_FROM AND @CBUILDING_ID_TO AND M.CNATIONALITY BETWEEN @CNATIONALITY_FROM AND @CNATIONALITY_TO " &
                "AND (IFNULL(@CGENDER, '') = '' OR M.CGENDER = @CGENDER)) " &
                "WHERE NOT @LAGE OR IAGE BETWEEN @IAGE_FROM AND @IAGE_TO ORDER BY CBUILDING_ID, CUNIT_ID, CREF_NO, CMEMBER_NAME", poParam)
        End Function

    End Class

End Namespace
