Imports IXVEVIKBack

Namespace BCM00100Common

    ''' <summary>A row of the property or payment-type pick-list.</summary>
    Public Class BCM00100CommonDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace BCM00100Back

    ''' <summary>The card setup of property CPROPERTY_ID of company CCCOMPANY_ID; CLANG_ID is the payment-type list's filter.</summary>
    Public Class BCM00100DTO
        Public Property CCCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property NCARD_FEE As Decimal
        Public Property NDEPOSIT As Decimal
        Public Property CPAYMENT_TYPE As String
        Public Property CLANG_ID As String
    End Class

    Public Class BCM00100CLS

        ''' <summary>
        ''' Keyed by company and property, so there is one setup row for each pair.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID AS CCCOMPANY_ID, CPROPERTY_ID, NCARD_FEE, NDEPOSIT, CPAYMENT_TYPE FROM CARD_SETUP " &
            "WHERE CCOMPANY_ID = @CCCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID"

        Public Function R_GetRecord(poEntity As BCM00100DTO) As BCM00100DTO
            Return DbHelper.GetRecord(Of BCM00100DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As BCM00100DTO, poCRUDMode As eCRUDMode) As BCM00100DTO
            ' The UPDATE rewrites fee, deposit and payment type. Company and property only select
            ' the row.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO CARD_SETUP (CCOMPANY_ID, CPROPERTY_ID, NCARD_FEE, NDEPOSIT, CPAYMENT_TYPE) VALUES (@CCCOMPANY_ID, @CPROPERTY_ID, @NCARD_FEE, @NDEPOSIT, @CPAYMENT_TYPE)",
                "UPDATE CARD_SETUP SET NCARD_FEE = @NCARD_FEE, NDEPOSIT = @NDEPOSIT, CPAYMENT_TYPE = @CPAYMENT_TYPE WHERE CCOMPANY_ID = @CCCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID")
        End Function

        ''' <summary>All the company's properties.</summary>
        Public Function getCmbProperty(poEntity As BCM00100DTO) As List(Of BCM00100Common.BCM00100CommonDTO)
            ' Unlike ACM00100 there is no user filter: every property of company @CCCOMPANY_ID is
            ' returned, ordered by id.
            Return DbHelper.Query(Of BCM00100Common.BCM00100CommonDTO)(
                "SELECT CPROPERTY_ID AS CCODE, CPROPERTY_NAME AS CNAME FROM PROPERTY WHERE CCOMPANY_ID = @CCCOMPANY_ID ORDER BY CPROPERTY_ID", poEntity)
        End Function

        Public Function getCmbPaymentType(poEntity As BCM00100DTO) As List(Of BCM00100Common.BCM00100CommonDTO)
            ' Only CLANG_ID is read from poEntity.
            Return DbHelper.CodeList(Of BCM00100Common.BCM00100CommonDTO)("PAYMENT_TYPE", poEntity.CLANG_ID)
        End Function

    End Class

End Namespace
