Imports IXVEVIKBack

Namespace BPI00100Common

    ''' <summary>A row of the e-form inquiry, or of the property or e-form type pick-list (CCODE / CNAME).</summary>
    Public Class BPI00100StreamDTO
        Inherits EFormInquiryRow
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace BPI00100Back

    ''' <summary>
    ''' The filter of the e-form inquiry: a property's e-forms of one type (CTRANSACTION_CODE) or all (LALL_EFORM); when
    ''' LENABLE_EFORM_PERIOD, of the periods CPERIOD_FROM to CPERIOD_TO (yyyyMM, the month of CREFERENCE_DATE); of the statuses
    ''' and work statuses whose flags are set; names in CLANGUAGE_ID. CCOMPANY_ID / CUSER_ID: the property pick-list.
    ''' </summary>
    Public Class BPI00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTRANSACTION_CODE As String
        Public Property CPERIOD_FROM As String
        Public Property CPERIOD_TO As String
        Public Property CLANGUAGE_ID As String
        Public Property LALL_EFORM As Boolean
        Public Property LENABLE_EFORM_PERIOD As Boolean
        Public Property LDRAFT As Boolean
        Public Property LOPEN As Boolean
        Public Property LINPROGRESS As Boolean
        Public Property LAPPROVED As Boolean
        Public Property LCLOSED As Boolean
        Public Property LREJECTED As Boolean
        Public Property LCANCELLED As Boolean
        Public Property LWORK_OPEN As Boolean
        Public Property LWORK_INPROGRESS As Boolean
        Public Property LWORK_CLOSED As Boolean
    End Class

    Public Class BPI00100CLS

        Public Function GenerateInquiry(poParam As BPI00100DTO) As List(Of BPI00100Common.BPI00100StreamDTO)
            Return DbHelper.Query(Of BPI00100Common.BPI00100StreamDTO)(SelectEForms("CLANGUAGE_ID") & EFORM_TYPE_FILTER & EFORM_STATUS_FILTER & EFORM_WORK_FILTER &
                " AND (NOT @LENABLE_EFORM_PERIOD OR SUBSTR(E.CREFERENCE_DATE, 1, 6) BETWEEN @CPERIOD_FROM AND @CPERIOD_TO) " &
                "ORDER BY E.CTRANSACTION_CODE, E.CREFERENCE_NO", poParam)
        End Function

        Public Function GetCmbEFormType(poParam As BPI00100DTO) As List(Of BPI00100Common.BPI00100StreamDTO)
            Return DbHelper.Query(Of BPI00100Common.BPI00100StreamDTO)(EFORM_TYPE_LIST, poParam)
        End Function

        ''' <summary>The company's properties the user sees.</summary>
        Public Function GetCmbProperty(poParam As BPI00100DTO) As List(Of BPI00100Common.BPI00100StreamDTO)
            Return DbHelper.Query(Of BPI00100Common.BPI00100StreamDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

    End Class

End Namespace
