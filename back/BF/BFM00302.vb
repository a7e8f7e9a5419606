Imports IXVEVIKBack

Namespace BFM00300Back

    ''' <summary>The booking fee of a facility for one fee type (a code of class BF_FEE_TYPE).</summary>
    Public Class BFM00302DTO
        ''' <summary>
        ''' CLANG_ID is read only by getBookingFeeList's join to CODE_LIST.
        ''' </summary>
        Public Property CLANG_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CFEE_TYPE As String
        Public Property NFEE_AMOUNT As Decimal
    End Class

    Public Class BFM00302CLS

        ''' <summary>
        ''' Unlike BFM00300CLS's BY_KEY, this one starts with "WHERE", so it is appended directly.
        ''' Fee type is part of the key, so a facility holds at most one fee per type.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE AND CFEE_TYPE = @CFEE_TYPE"
        ''' <summary>
        ''' The key is already inside SELECT_RECORD, so R_GetRecord and R_Save use it without adding
        ''' a WHERE.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CPROPERTY_ID, CFACILITY_CODE, CFEE_TYPE, NFEE_AMOUNT FROM BF_BOOKING_FEE " & BY_KEY

        Public Function R_GetRecord(poEntity As BFM00302DTO) As BFM00302DTO
            Return DbHelper.GetRecord(Of BFM00302DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00302DTO, poCRUDMode As eCRUDMode) As BFM00302DTO
            ' The UPDATE sets only NFEE_AMOUNT. Changing a fee's type means deleting the old row
            ' and inserting a new one.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO BF_BOOKING_FEE (CPROPERTY_ID, CFACILITY_CODE, CFEE_TYPE, NFEE_AMOUNT) VALUES (@CPROPERTY_ID, @CFACILITY_CODE, @CFEE_TYPE, @NFEE_AMOUNT)",
                "UPDATE BF_BOOKING_FEE SET NFEE_AMOUNT = @NFEE_AMOUNT " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BFM00302DTO)
            ' Removes one fee type of one facility; other fee types of that facility stay.
            DbHelper.Execute("DELETE FROM BF_BOOKING_FEE " & BY_KEY, poEntity)
        End Sub

        ''' <summary>The facility's fees with the fee-type names in the language CLANG_ID.</summary>
        Public Function getBookingFeeList(poEntity As BFM00302DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' The LEFT JOIN keeps fees whose type has no name in CLANG_ID, with CFEE_TYPE_NAME
            ' left without a value. Rows are ordered by the fee-type code, not the name.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT B.CPROPERTY_ID, B.CFACILITY_CODE, B.CFEE_TYPE, C.CNAME AS CFEE_TYPE_NAME, B.NFEE_AMOUNT FROM BF_BOOKING_FEE B " &
                "LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'BF_FEE_TYPE' AND C.CCODE = B.CFEE_TYPE " &
                "WHERE B.CPROPERTY_ID = @CPROPERTY_ID AND B.CFACILITY_CODE = @CFACILITY_CODE ORDER BY B.CFEE_TYPE", poEntity)
        End Function

        ''' <summary>The property's active facilities.</summary>
        Public Function getCmbFacilityList(poEntity As BFM00302DTO) As List(Of BFM00300Common.ComboBoxDTO)
            ' Only facilities with LACTIVE = 1 appear. A facility deactivated through
            ' doActiveProcess drops out of this combo, while its fee rows stay in BF_BOOKING_FEE.
            Return DbHelper.Query(Of BFM00300Common.ComboBoxDTO)(
                "SELECT CFACILITY_CODE AS CCODE, CFACILITY_NAME AS CNAME FROM BF_FACILITY WHERE CPROPERTY_ID = @CPROPERTY_ID AND LACTIVE = 1 ORDER BY CFACILITY_CODE", poEntity)
        End Function

    End Class

End Namespace
