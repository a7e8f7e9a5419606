Imports IXVEVIKBack

Namespace BCM00200Common

    ''' <summary>A row of the property pick-list (CCODE, CNAME) or of the unit list (also its building, floor and card limit).</summary>
    Public Class BCM00200CommonDTO
        ''' <summary>
        ''' In GetUnitList rows, CCODE and CNAME are the unit's id and name, and NMAX_CARD is its
        ''' card limit.
        ''' </summary>
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property NMAX_CARD As Integer
    End Class

End Namespace

Namespace BCM00200Back

    ''' <summary>How many cards unit CUNIT_ID may hold; CUSER_ID is the lists' filter.</summary>
    Public Class BCM00200DTO
        ''' <summary>
        ''' The five columns from company down to unit together pick one CARD_UNIT_SETUP row.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property NMAX_CARD As Integer
        ''' <summary>
        ''' CUSER_ID is not a CARD_UNIT_SETUP column. Only the USER_PROPERTY join of GetUnitList and
        ''' the query of GetPropertyList use it.
        ''' </summary>
        Public Property CUSER_ID As String
    End Class

    Public Class BCM00200CLS

        ''' <summary>
        ''' SELECT_RECORD ends in a space so BY_KEY can follow it directly.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, NMAX_CARD FROM CARD_UNIT_SETUP "
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CBUILDING_ID = @CBUILDING_ID " &
            "AND CFLOOR_ID = @CFLOOR_ID AND CUNIT_ID = @CUNIT_ID"

        Public Function R_GetRecord(poEntity As BCM00200DTO) As BCM00200DTO
            Return DbHelper.GetRecord(Of BCM00200DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' NMAX_CARD is the only column the UPDATE changes. The five key columns select the row.
        ''' </summary>
        Public Function R_Save(poEntity As BCM00200DTO, poCRUDMode As eCRUDMode) As BCM00200DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO CARD_UNIT_SETUP (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, NMAX_CARD) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CBUILDING_ID, @CFLOOR_ID, @CUNIT_ID, @NMAX_CARD)",
                "UPDATE CARD_UNIT_SETUP SET NMAX_CARD = @NMAX_CARD " & BY_KEY)
        End Function

        ''' <summary>The units of the property, when the user may see it, with their card limit (0 when none is set).</summary>
        Public Function GetUnitList(poEntity As BCM00200DTO) As List(Of BCM00200Common.BCM00200CommonDTO)
            ' The inner join on USER_PROPERTY returns nothing unless @CUSER_ID has the property.
            ' The LEFT JOIN keeps units that have no setup row, and IFNULL reports their limit as
            ' 0. Example: a unit whose CARD_UNIT_SETUP row says 3 shows 3, and a unit without a
            ' row shows 0.
            Return DbHelper.Query(Of BCM00200Common.BCM00200CommonDTO)(
                "SELECT U.CUNIT_ID AS CCODE, U.CUNIT_NAME AS CNAME, U.CBUILDING_ID, U.CFLOOR_ID, IFNULL(S.NMAX_CARD, 0) AS NMAX_CARD FROM UNIT U " &
                "JOIN USER_PROPERTY P ON P.CCOMPANY_ID = U.CCOMPANY_ID AND P.CPROPERTY_ID = U.CPROPERTY_ID AND P.CUSER_ID = @CUSER_ID " &
                "LEFT JOIN CARD_UNIT_SETUP S ON S.CCOMPANY_ID = U.CCOMPANY_ID AND S.CPROPERTY_ID = U.CPROPERTY_ID AND S.CBUILDING_ID = U.CBUILDING_ID " &
                "AND S.CFLOOR_ID = U.CFLOOR_ID AND S.CUNIT_ID = U.CUNIT_ID WHERE U.CPROPERTY_ID = @CPROPERTY_ID ORDER BY U.CBUILDING_ID, U.CFLOOR_ID, U.CUNIT_ID", poEntity)
        End Function

        ''' <summary>The company's properties the user may see.</summary>
        Public Function GetPropertyList(poEntity As BCM00200DTO) As List(Of BCM00200Common.BCM00200CommonDTO)
            ' The whole DTO is passed to the shared USER_PROPERTY_LIST query.
            Return DbHelper.Query(Of BCM00200Common.BCM00200CommonDTO)(DbHelper.USER_PROPERTY_LIST, poEntity)
        End Function

    End Class

End Namespace
