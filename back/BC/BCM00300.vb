Imports IXVEVIKBack

Namespace BCM00300Common

    ''' <summary>A row of the property or card-type pick-list (CCODE, CNAME) or of the card list (CCODE the card number).</summary>
    Public Class BCM00300CommonDTO
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property CCARD_TYPE As String
        Public Property CSTATUS As String
    End Class

End Namespace

Namespace BCM00300Back

    ''' <summary>Card CCARD_NO of property CPROPERTY_ID of company CCCOMPANY_ID; CUSER_ID and CLANG_ID are the lists' filters.</summary>
    Public Class BCM00300DTO
        Public Property CCCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CCARD_NO As String
        Public Property CCARD_TYPE As String
        Public Property CSTATUS As String
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
    End Class

    Public Class BCM00300CLS

        ''' <summary>
        ''' SELECT_RECORD ends in a space so BY_KEY can follow it directly.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID AS CCCOMPANY_ID, CPROPERTY_ID, CCARD_NO, CCARD_TYPE, CSTATUS FROM CARD "
        ''' <summary>
        ''' Company, property and card number together pick one card.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CCARD_NO = @CCARD_NO"

        Public Function R_GetRecord(poEntity As BCM00300DTO) As BCM00300DTO
            Return DbHelper.GetRecord(Of BCM00300DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BCM00300DTO, poCRUDMode As eCRUDMode) As BCM00300DTO
            ' Card type and status are the only columns the UPDATE changes.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO CARD (CCOMPANY_ID, CPROPERTY_ID, CCARD_NO, CCARD_TYPE, CSTATUS) VALUES (@CCCOMPANY_ID, @CPROPERTY_ID, @CCARD_NO, @CCARD_TYPE, @CSTATUS)",
                "UPDATE CARD SET CCARD_TYPE = @CCARD_TYPE, CSTATUS = @CSTATUS " & BY_KEY)
        End Function

        ''' <summary>The cards of the property, when the user may see it.</summary>
        Public Function getCardList(poEntity As BCM00300DTO) As List(Of BCM00300Common.BCM00300CommonDTO)
            ' Rows fill CCODE, CCARD_TYPE and CSTATUS but not CNAME. The inner join on
            ' USER_PROPERTY yields nothing unless @CUSER_ID has the property.
            Return DbHelper.Query(Of BCM00300Common.BCM00300CommonDTO)(
                "SELECT C.CCARD_NO AS CCODE, C.CCARD_TYPE, C.CSTATUS FROM CARD C JOIN USER_PROPERTY P ON P.CCOMPANY_ID = C.CCOMPANY_ID " &
                "AND P.CPROPERTY_ID = C.CPROPERTY_ID AND P.CUSER_ID = @CUSER_ID WHERE C.CPROPERTY_ID = @CPROPERTY_ID ORDER BY C.CCARD_NO", poEntity)
        End Function

        Public Function getCmbCardType(poEntity As BCM00300DTO) As List(Of BCM00300Common.BCM00300CommonDTO)
            ' Reads the code class "CARD_TYPE" in the language CLANG_ID. No other field is read.
            Return DbHelper.CodeList(Of BCM00300Common.BCM00300CommonDTO)("CARD_TYPE", poEntity.CLANG_ID)
        End Function

        ''' <summary>All the company's properties.</summary>
        Public Function getCmbProperty(poEntity As BCM00300DTO) As List(Of BCM00300Common.BCM00300CommonDTO)
            ' No user filter here: every property of company @CCCOMPANY_ID is returned, ordered by
            ' id.
            Return DbHelper.Query(Of BCM00300Common.BCM00300CommonDTO)(
                "SELECT CPROPERTY_ID AS CCODE, CPROPERTY_NAME AS CNAME FROM PROPERTY WHERE CCOMPANY_ID = @CCCOMPANY_ID ORDER BY CPROPERTY_ID", poEntity)
        End Function

    End Class

End Namespace
