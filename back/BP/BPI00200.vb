Imports IXVEVIKBack

Namespace BPI00200Common

    ''' <summary>A row of the tenant inquiry (an e-form) or of the tenant list, or of the property or e-form type pick-list (CCODE / CNAME).</summary>
    Public Class BPI00200StreamDTO
        Inherits EFormInquiryRow
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace BPI00200Back

    ''' <summary>
    ''' The filter of the tenant inquiry: a property's e-forms whose field CFILTER_BY (TENANT: the tenant id, TRANSACTION_TYPE:
    ''' the e-form type; another value matches none) is CFILTER_VALUE; names in CLANG_ID. CCOMPANY_ID / CUSER_ID: the property pick-list.
    ''' </summary>
    Public Class BPI00200DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CFILTER_BY As String
        Public Property CFILTER_VALUE As String
        Public Property CLANG_ID As String
    End Class

    Public Class BPI00200CLS

        Public Function GenerateInquiry(poParam As BPI00200DTO) As List(Of BPI00200Common.BPI00200StreamDTO)
            Return DbHelper.Query(Of BPI00200Common.BPI00200StreamDTO)(SelectEForms("CLANG_ID") &
                " AND CASE @CFILTER_BY WHEN 'TENANT' THEN E.CTENANT_ID WHEN 'TRANSACTION_TYPE' THEN E.CTRANSACTION_CODE END = @CFILTER_VALUE " &
                "ORDER BY E.CREFERENCE_DATE, E.CTRANSACTION_CODE, E.CREFERENCE_NO", poParam)
        End Function

        ''' <summary>The company's properties the user sees.</summary>
        Public Function GetCmbProperty(poParam As BPI00200DTO) As List(Of BPI00200Common.BPI00200StreamDTO)
            Return DbHelper.Query(Of BPI00200Common.BPI00200StreamDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function GetCmbTransactionType(poParam As BPI00200DTO) As List(Of BPI00200Common.BPI00200StreamDTO)
            Return DbHelper.Query(Of BPI00200Common.BPI00200StreamDTO)(EFORM_TYPE_LIST, poParam)
        End Function

        Public Function getTenantList(poParam As BPI00200DTO) As List(Of BPI00200Common.BPI00200StreamDTO)
            Return DbHelper.Query(Of BPI00200Common.BPI00200StreamDTO)(EFORM_TENANT_LIST, poParam)
        End Function

    End Class

End Namespace
