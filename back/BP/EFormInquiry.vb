Namespace IXVEVIKBack

    ''' <summary>An e-form of a property (table EFORM) as the e-form inquiries (BPI00100, BPI00200) and report (BPR00100) list it.</summary>
    Public Class EFormInquiryRow
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTRANSACTION_CODE As String
        Public Property CTRANSACTION_NAME As String
        Public Property CREFERENCE_NO As String
        Public Property CREFERENCE_DATE As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CUNIT_ID As String
        Public Property CDESCRIPTION As String
        Public Property CTRANS_STATUS As String
        Public Property CTRANS_STATUS_NAME As String
        Public Property CWORK_STATUS As String
        Public Property CWORK_STATUS_NAME As String
        Public Property LTENANT_APPS As Boolean
        Public Property CCREATE_BY As String
    End Class

    ''' <summary>
    ''' The reads the e-form inquiries and report share. A property is named by its id alone (the programs send no company);
    ''' its e-form types are those of its company (EFORM_TRANSACTION), inactive ones too, as old e-forms may be of them.
    ''' </summary>
    Public Module EFormInquiry

        ''' <summary>The e-forms of @CPROPERTY_ID with their type, tenant and status names (in the language @pcLangParam; a missing name is empty).</summary>
        Public Function SelectEForms(pcLangParam As String) As String
            Return "SELECT E.CCOMPANY_ID, E.CPROPERTY_ID, E.CTRANSACTION_CODE, T.CTRANSACTION_NAME, E.CREFERENCE_NO, E.CREFERENCE_DATE, E.CTENANT_ID, " &
                "N.CTENANT_NAME, E.CUNIT_ID, E.CDESCRIPTION, E.CTRANS_STATUS, S.CNAME AS CTRANS_STATUS_NAME, E.CWORK_STATUS, W.CNAME AS CWORK_STATUS_NAME, " &
                "E.LTENANT_APPS, E.CCREATE_BY FROM EFORM E " &
                "LEFT JOIN EFORM_TRANSACTION T ON T.CCOMPANY_ID = E.CCOMPANY_ID AND T.CTRANSACTION_CODE = E.CTRANSACTION_CODE " &
                "LEFT JOIN TENANT N ON N.CCOMPANY_ID = E.CCOMPANY_ID AND N.CPROPERTY_ID = E.CPROPERTY_ID AND N.CTENANT_ID = E.CTENANT_ID " &
                $"LEFT JOIN CODE_LIST S ON S.CLANG_ID = @{pcLangParam} AND S.CCLASS_ID = 'EFORM_STATUS' AND S.CCODE = E.CTRANS_STATUS " &
                $"LEFT JOIN CODE_LIST W ON W.CLANG_ID = @{pcLangParam} AND W.CCLASS_ID = 'EFORM_WORK_STATUS' AND W.CCODE = E.CWORK_STATUS " &
                "WHERE E.CPROPERTY_ID = @CPROPERTY_ID"
        End Function

        ''' <summary>One e-form type (@CTRANSACTION_CODE) unless @LALL_EFORM.</summary>
        Public Const EFORM_TYPE_FILTER As String = " AND (@LALL_EFORM OR E.CTRANSACTION_CODE = @CTRANSACTION_CODE)"

        ''' <summary>The e-form statuses whose flag (@LDRAFT, @LOPEN...) is set; no flag set, no e-form.</summary>
        Public ReadOnly EFORM_STATUS_FILTER As String = Flags("E.CTRANS_STATUS", "L", "DRAFT", "OPEN", "INPROGRESS", "APPROVED", "CLOSED", "REJECTED", "CANCELLED")

        ''' <summary>The work statuses whose flag (@LWORK_OPEN, @LWORK_INPROGRESS, @LWORK_CLOSED) is set.</summary>
        Public ReadOnly EFORM_WORK_FILTER As String = Flags("E.CWORK_STATUS", "LWORK_", "OPEN", "INPROGRESS", "CLOSED")

        Private Function Flags(pcColumn As String, pcPrefix As String, ParamArray paCodes() As String) As String
            Return " AND (" & String.Join(" OR ", paCodes.Select(Function(c) $"@{pcPrefix}{c} AND {pcColumn} = '{c}'")) & ")"
        End Function

        ''' <summary>The e-form types of the company of @CPROPERTY_ID, as CCODE / CNAME.</summary>
        Public Const EFORM_TYPE_LIST As String =
            "SELECT T.CTRANSACTION_CODE AS CCODE, T.CTRANSACTION_NAME AS CNAME FROM EFORM_TRANSACTION T JOIN PROPERTY P ON P.CCOMPANY_ID = T.CCOMPANY_ID " &
            "WHERE P.CPROPERTY_ID = @CPROPERTY_ID ORDER BY T.CTRANSACTION_CODE"

        ''' <summary>The tenants of @CPROPERTY_ID.</summary>
        Public Const EFORM_TENANT_LIST As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CUNIT_ID FROM TENANT WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CTENANT_ID"

    End Module

End Namespace
