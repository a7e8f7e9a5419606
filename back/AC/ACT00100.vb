Imports IXVEVIKBack

Namespace ACT00100Common

    ''' <summary>
    ''' Same CCODE/CNAME shape as ACT00100CommonDTO. The property and payment-type lists return this
    ''' type.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the tenant or replacement-card pick-list.</summary>
    Public Class ACT00100CommonDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace ACT00100Back

    ''' <summary>
    ''' An access-card request (CREQUEST_NO) of tenant CTENANT_ID of a unit for a card of kind ICARD_TYPE; a replacement
    ''' names the card it replaces. CUSER_ID and CLANG_ID are the pick-lists' filters.
    ''' </summary>
    Public Class ACT00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CREQUEST_NO As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CTENANT_ID As String
        Public Property ICARD_TYPE As Integer
        Public Property CCARD_NO As String
        ''' <summary>
        ''' Once any saved request of the company and property names a card here,
        ''' GetCmbReplacementCardNo stops offering that card.
        ''' </summary>
        Public Property CREPLACEMENT_CARD_NO As String
        Public Property CPAYMENT_TYPE As String
        Public Property NCARD_PRICE As Decimal
        ''' <summary>
        ''' CUSER_ID and CLANG_ID are not in COLUMNS, so neither is read from or written to
        ''' ACCESS_CARD_REQUEST.
        ''' </summary>
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
    End Class

    Public Class ACT00100CLS

        Private Const COLUMNS As String = "CCOMPANY_ID, CPROPERTY_ID, CREQUEST_NO, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CTENANT_ID, ICARD_TYPE, " &
            "CCARD_NO, CREPLACEMENT_CARD_NO, CPAYMENT_TYPE, NCARD_PRICE"
        ''' <summary>
        ''' BY_KEY starts with a space so it can follow a table name directly.
        ''' </summary>
        Private Const BY_KEY As String = " WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CREQUEST_NO = @CREQUEST_NO"
        ''' <summary>
        ''' Matches on property, building, floor and unit only, with no company filter. Both the
        ''' tenant list and the replacement-card list use it.
        ''' </summary>
        Private Const BY_UNIT As String = " WHERE CPROPERTY_ID = @CPROPERTY_ID AND CBUILDING_ID = @CBUILDING_ID AND CFLOOR_ID = @CFLOOR_ID AND CUNIT_ID = @CUNIT_ID"

        Public Function R_GetRecord(poEntity As ACT00100DTO) As ACT00100DTO
            Return DbHelper.GetRecord(Of ACT00100DTO)("SELECT " & COLUMNS & " FROM ACCESS_CARD_REQUEST" & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As ACT00100DTO, poCRUDMode As eCRUDMode) As ACT00100DTO
            ' The UPDATE rewrites every column except the three key ones, which only select the
            ' row.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, "SELECT " & COLUMNS & " FROM ACCESS_CARD_REQUEST" & BY_KEY,
                "INSERT INTO ACCESS_CARD_REQUEST (" & COLUMNS & ") VALUES (" & "@" & COLUMNS.Replace(", ", ", @") & ")",
                "UPDATE ACCESS_CARD_REQUEST SET CBUILDING_ID = @CBUILDING_ID, CFLOOR_ID = @CFLOOR_ID, CUNIT_ID = @CUNIT_ID, CTENANT_ID = @CTENANT_ID, " &
                "ICARD_TYPE = @ICARD_TYPE, CCARD_NO = @CCARD_NO, CREPLACEMENT_CARD_NO = @CREPLACEMENT_CARD_NO, CPAYMENT_TYPE = @CPAYMENT_TYPE, " &
                "NCARD_PRICE = @NCARD_PRICE" & BY_KEY)
        End Function

        ''' <summary>The card price of the property's access-card setup (ACM00100).</summary>
        Public Function getPriceFromSystemParam(pcProperty As String) As ACT00100DTO
            ' Looks up the setup by CPROPERTY_ID alone and reads only CPROPERTY_ID and NCARD_PRICE
            ' into the result.
            Return DbHelper.GetRecord(Of ACT00100DTO)("SELECT CPROPERTY_ID, NCARD_PRICE FROM ACCESS_CARD_SETUP WHERE CPROPERTY_ID = @CPROPERTY_ID",
                New ACT00100DTO With {.CPROPERTY_ID = pcProperty})
        End Function

        ''' <summary>The company's properties the user may see.</summary>
        Public Function GetCmbProperty(poEntity As ACT00100DTO) As List(Of ACT00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of ACT00100Common.ComboBoxDTO)(DbHelper.USER_PROPERTY_LIST, poEntity)
        End Function

        ''' <summary>The tenants of the unit.</summary>
        Public Function GetCmbTenant(poEntity As ACT00100DTO) As List(Of ACT00100Common.ACT00100CommonDTO)
            ' The columns are aliased to CCODE and CNAME so they fill ACT00100CommonDTO.
            Return DbHelper.Query(Of ACT00100Common.ACT00100CommonDTO)(
                "SELECT CTENANT_ID AS CCODE, CTENANT_NAME AS CNAME FROM TENANT" & BY_UNIT & " ORDER BY CTENANT_ID", poEntity)
        End Function

        ''' <summary>The cards of kind ICARD_TYPE requested for the unit that no later request has replaced, with their tenant.</summary>
        Public Function GetCmbReplacementCardNo(poEntity As ACT00100DTO) As List(Of ACT00100Common.ACT00100CommonDTO)
            ' R holds the unit's requests. The LEFT JOIN keeps a card whose tenant row is missing,
            ' with a null CNAME. A card is dropped when any request of the same company and
            ' property names it in CREPLACEMENT_CARD_NO. The IS NOT NULL in that subquery matters,
            ' because a single null in a NOT IN list would hide every card. Example: a request for
            ' card 001 plus one for 002 replacing 001 leaves only 002.
            Return DbHelper.Query(Of ACT00100Common.ACT00100CommonDTO)(
                "SELECT R.CCARD_NO AS CCODE, T.CTENANT_NAME AS CNAME FROM (SELECT * FROM ACCESS_CARD_REQUEST" & BY_UNIT & ") R " &
                "LEFT JOIN TENANT T ON T.CCOMPANY_ID = R.CCOMPANY_ID AND T.CPROPERTY_ID = R.CPROPERTY_ID AND T.CTENANT_ID = R.CTENANT_ID " &
                "WHERE R.ICARD_TYPE = @ICARD_TYPE AND R.CCARD_NO IS NOT NULL AND R.CCARD_NO NOT IN (SELECT CREPLACEMENT_CARD_NO FROM ACCESS_CARD_REQUEST " &
                "WHERE CCOMPANY_ID = R.CCOMPANY_ID AND CPROPERTY_ID = R.CPROPERTY_ID AND CREPLACEMENT_CARD_NO IS NOT NULL) ORDER BY R.CCARD_NO", poEntity)
        End Function

        Public Function getCmbPaymentType(poEntity As ACT00100DTO) As List(Of ACT00100Common.ComboBoxDTO)
            ' Reads the same "PAYMENT_TYPE" code list as ACM00100, chosen by CLANG_ID alone.
            Return DbHelper.CodeList(Of ACT00100Common.ComboBoxDTO)("PAYMENT_TYPE", poEntity.CLANG_ID)
        End Function

    End Class

End Namespace
