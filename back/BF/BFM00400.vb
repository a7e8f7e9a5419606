Imports IXVEVIKBack

Namespace BFM00400Common

    ''' <summary>
    ''' Holds a code-and-name pair for the property combo and the payment-gateway combo.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of a property's payment-gateway configurations (and the columns of the record, BFM00400DTO).</summary>
    Public Class BFM00400CommonDTO
        ''' <summary>
        ''' These fields are exactly SELECT_CONFIG's columns, so getConfigList rows and BFM00400DTO,
        ''' which inherits them, take the same query output.
        ''' </summary>
        Public Property CPROPERTY_ID As String
        Public Property CPAYMENT_GATEWAY As String
        Public Property CMERCHANT_ID As String
        Public Property NVA_EXPIRED_TIME As Integer
        Public Property LACTIVE As Boolean
    End Class

End Namespace

Namespace BFM00400Back

    ''' <summary>
    ''' The configuration of payment gateway CPAYMENT_GATEWAY (a code of class BF_PAYMENT_GATEWAY) for property CPROPERTY_ID:
    ''' the merchant id and how many hours a virtual account stays open (NVA_EXPIRED_TIME).
    ''' </summary>
    Public Class BFM00400DTO
        Inherits BFM00400Common.BFM00400CommonDTO
        ''' <summary>
        ''' None of these fields are BF_PAYMENT_GATEWAY_CONFIG columns. CLANG_ID is read by
        ''' GetCmbPaymentGateway.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
    End Class

    Public Class BFM00400CLS

        ''' <summary>
        ''' The key is property plus gateway, so a property holds at most one configuration per
        ''' gateway.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CPAYMENT_GATEWAY = @CPAYMENT_GATEWAY"
        ''' <summary>
        ''' The text ends in a space and has no WHERE. R_GetRecord appends BY_KEY, while
        ''' getConfigList adds a filter by property alone.
        ''' </summary>
        Private Const SELECT_CONFIG As String = "SELECT CPROPERTY_ID, CPAYMENT_GATEWAY, CMERCHANT_ID, NVA_EXPIRED_TIME, LACTIVE FROM BF_PAYMENT_GATEWAY_CONFIG "

        Public Sub R_Delete(poEntity As BFM00400DTO)
            ' Removes one gateway configuration of one property.
            DbHelper.Execute("DELETE FROM BF_PAYMENT_GATEWAY_CONFIG " & BY_KEY, poEntity)
        End Sub

        Public Function R_GetRecord(poEntity As BFM00400DTO) As BFM00400DTO
            Return DbHelper.GetRecord(Of BFM00400DTO)(SELECT_CONFIG & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00400DTO, poCRUDMode As eCRUDMode) As BFM00400DTO
            ' LACTIVE is written directly by this UPDATE, without the SetActive status check that
            ' facilities and venues go through.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_CONFIG & BY_KEY,
                "INSERT INTO BF_PAYMENT_GATEWAY_CONFIG (CPROPERTY_ID, CPAYMENT_GATEWAY, CMERCHANT_ID, NVA_EXPIRED_TIME, LACTIVE) " &
                "VALUES (@CPROPERTY_ID, @CPAYMENT_GATEWAY, @CMERCHANT_ID, @NVA_EXPIRED_TIME, @LACTIVE)",
                "UPDATE BF_PAYMENT_GATEWAY_CONFIG SET CMERCHANT_ID = @CMERCHANT_ID, NVA_EXPIRED_TIME = @NVA_EXPIRED_TIME, LACTIVE = @LACTIVE " & BY_KEY)
        End Function

        ''' <summary>The virtual-account time a new configuration of the property starts with: the longest its configurations use, 0 when none.</summary>
        Public Function getDefaultVAExpiredTime(pcPropertyId As String) As Integer
            ' MAX covers every configuration of the property, inactive ones too, and IFNULL turns
            ' "no configurations" into 0. For example, configurations of 24 and 48 hours give 48.
            Return Scalar(Of Integer)("SELECT IFNULL(MAX(NVA_EXPIRED_TIME), 0) AS VALUE FROM BF_PAYMENT_GATEWAY_CONFIG WHERE CPROPERTY_ID = @CPROPERTY_ID",
                                      New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function GetCmbProperty(poEntity As BFM00400DTO) As List(Of BFM00400Common.ComboBoxDTO)
            ' Runs the shared COMPANY_PROPERTY_LIST text with poEntity as its parameters, as
            ' BFM00100CLS and BFM00300CLS also do.
            Return DbHelper.Query(Of BFM00400Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        Public Function GetCmbPaymentGateway(poEntity As BFM00400DTO) As List(Of BFM00400Common.ComboBoxDTO)
            ' Takes the language from poEntity.CLANG_ID, whereas BFM00100CLS.GetCmbPaymentGateway
            ' takes it as a plain argument.
            Return DbHelper.CodeList(Of BFM00400Common.ComboBoxDTO)("BF_PAYMENT_GATEWAY", poEntity.CLANG_ID)
        End Function

        Public Function getConfigList(poEntity As BFM00400DTO) As List(Of BFM00400Common.BFM00400CommonDTO)
            ' Lists all of the property's configurations, active or not, ordered by gateway code.
            Return DbHelper.Query(Of BFM00400Common.BFM00400CommonDTO)(SELECT_CONFIG & "WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CPAYMENT_GATEWAY", poEntity)
        End Function

    End Class

End Namespace
