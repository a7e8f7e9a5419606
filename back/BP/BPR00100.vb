Imports IXVEVIKBack

Namespace BPR00100Common

    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the e-form report (an e-form), of its sub-reports (a work step; an approval-log entry) or of a lookup (e-form, tenant, unit).</summary>
    Public Class BPR00100CommonDTO
        Inherits EFormInquiryRow
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_NAME As String
        Public Property CUNIT_TYPE As String
        Public Property NSEQUENCE As Integer
        Public Property CWORK_DESCRIPTION As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property CACTION As String
        Public Property DLOG_TIME As String
    End Class

End Namespace

Namespace BPR00100Back

    ''' <summary>
    ''' The filter of the e-form report: a property's e-forms of the periods CPERIOD_FROM to CPERIOD_TO (yyyyMM, the month of
    ''' CREFERENCE_DATE), of one type unless LALL_EFORM, of one unit unless LALL_UNIT, of the tenant CTENANT_ID and the reference
    ''' CREFERENCE_NO when given, of the statuses whose flags are set; names in CLANG_ID; grouped by CREPORT_TYPE (TENANT, UNIT,
    ''' else the e-form type). CUSER_ID, the user who runs it, filters nothing. The e-mail of the report: CEMAIL_ID, the next id of
    ''' the company's EMAIL rows; CEMAIL_FORMAT, the format kept in SYSTEM_PARAMETER under the id CEMAIL_FORMAT_ID.
    ''' </summary>
    Public Class BPR00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPERIOD_FROM As String
        Public Property CPERIOD_TO As String
        Public Property CREPORT_TYPE As String
        Public Property LALL_EFORM As Boolean
        Public Property CTRANSACTION_CODE As String
        Public Property LALL_UNIT As Boolean
        Public Property CUNIT_ID As String
        Public Property CTENANT_ID As String
        Public Property CREFERENCE_NO As String
        Public Property CLANG_ID As String
        Public Property LDRAFT As Boolean
        Public Property LOPEN As Boolean
        Public Property LINPROGRESS As Boolean
        Public Property LAPPROVED As Boolean
        Public Property LCLOSED As Boolean
        Public Property LREJECTED As Boolean
        Public Property LCANCELLED As Boolean
        Public Property LAPPROVAL_ONLY As Boolean
        Public Property CEMAIL_ID As String
        Public Property CEMAIL_FORMAT_ID As String
        Public Property CEMAIL_FORMAT As String
    End Class

    Public Class BPR00100CLS

        Private Const ONE_EFORM As String = "CPROPERTY_ID = @CPROPERTY_ID AND {0}.CTRANSACTION_CODE = @CTRANSACTION_CODE AND {0}.CREFERENCE_NO = @CREFERENCE_NO "

        Public Function getReport(poParam As BPR00100DTO) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(SelectEForms("CLANG_ID") & EFORM_TYPE_FILTER & EFORM_STATUS_FILTER &
                " AND SUBSTR(E.CREFERENCE_DATE, 1, 6) BETWEEN @CPERIOD_FROM AND @CPERIOD_TO AND (@LALL_UNIT OR E.CUNIT_ID = @CUNIT_ID) " &
                "AND IFNULL(@CTENANT_ID, '') IN ('', E.CTENANT_ID) AND IFNULL(@CREFERENCE_NO, '') IN ('', E.CREFERENCE_NO) " &
                "ORDER BY CASE @CREPORT_TYPE WHEN 'TENANT' THEN E.CTENANT_ID WHEN 'UNIT' THEN E.CUNIT_ID ELSE E.CTRANSACTION_CODE END, E.CREFERENCE_DATE, E.CREFERENCE_NO", poParam)
        End Function

        ''' <summary>The work steps of one e-form.</summary>
        Public Function getSubReport(poParam As BPR00100DTO) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(
                "SELECT W.CTRANSACTION_CODE, W.CREFERENCE_NO, W.NSEQUENCE, W.CWORK_DESCRIPTION, W.CWORK_STATUS, C.CNAME AS CWORK_STATUS_NAME, W.CUSER_ID, U.CUSER_NAME " &
                "FROM EFORM_WORK W LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'EFORM_WORK_STATUS' AND C.CCODE = W.CWORK_STATUS " &
                "LEFT JOIN USERS U ON U.CCOMPANY_ID = W.CCOMPANY_ID AND U.CUSER_ID = W.CUSER_ID WHERE W." & String.Format(ONE_EFORM, "W") & "ORDER BY W.NSEQUENCE", poParam)
        End Function

        ''' <summary>The approval history of one e-form: its workflow-log entries, only those that approve or reject when LAPPROVAL_ONLY.</summary>
        Public Function getSubReport2(poParam As BPR00100DTO) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(
                "SELECT L.CTRANSACTION_CODE, L.CREFERENCE_NO, L.CACTION, L.CUSER_ID, U.CUSER_NAME, L.DLOG_TIME FROM ACTIVITY_APPROVAL_LOG L " &
                "LEFT JOIN USERS U ON U.CCOMPANY_ID = L.CCOMPANY_ID AND U.CUSER_ID = L.CUSER_ID WHERE L." & String.Format(ONE_EFORM, "L") &
                "AND (NOT @LAPPROVAL_ONLY OR L.CACTION IN ('APPROVE', 'REJECT')) ORDER BY L.DLOG_TIME, L.ROWID", poParam)
        End Function

        ''' <summary>The company's properties the user sees.</summary>
        Public Function GetCmbProperty(poParam As BPR00100DTO) As List(Of BPR00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of BPR00100Common.ComboBoxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function GetCmbEFormType(poParam As BPR00100DTO) As List(Of BPR00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of BPR00100Common.ComboBoxDTO)(EFORM_TYPE_LIST, poParam)
        End Function

        ''' <summary>The unit types the property's units have.</summary>
        Public Function GetCmbUnitType(poParam As BPR00100DTO) As List(Of BPR00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of BPR00100Common.ComboBoxDTO)(
                "SELECT DISTINCT CUNIT_TYPE AS CCODE, CUNIT_TYPE AS CNAME FROM UNIT WHERE CPROPERTY_ID = @CPROPERTY_ID AND CUNIT_TYPE IS NOT NULL ORDER BY CUNIT_TYPE", poParam)
        End Function

        ''' <summary>The property's e-forms of one type.</summary>
        Public Function geteFormLookupList(poParam As BPR00100DTO) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(SelectEForms("CLANG_ID") & " AND E.CTRANSACTION_CODE = @CTRANSACTION_CODE ORDER BY E.CREFERENCE_NO", poParam)
        End Function

        Public Function getTenantLookupList(pcPropertyId As String) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(EFORM_TENANT_LIST, New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function getUnitLookupList(pcPropertyId As String) As List(Of BPR00100Common.BPR00100CommonDTO)
            Return DbHelper.Query(Of BPR00100Common.BPR00100CommonDTO)(
                "SELECT CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME, CUNIT_TYPE FROM UNIT WHERE CPROPERTY_ID = @CPROPERTY_ID " &
                "ORDER BY CBUILDING_ID, CFLOOR_ID, CUNIT_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The format CEMAIL_FORMAT_ID (an error when there is none) and the next e-mail id of the company CCOMPANY_ID.</summary>
        Public Function getEmailIdAndFormat(poParam As BPR00100DTO) As BPR00100DTO
            Dim loRtn = getEmailFormat(poParam.CEMAIL_FORMAT_ID)
            loRtn.CCOMPANY_ID = poParam.CCOMPANY_ID
            loRtn.CEMAIL_ID = DbHelper.Query(Of BPR00100DTO)(
                "SELECT IFNULL(MAX(CAST(CEMAIL_ID AS INTEGER)), 0) + 1 AS CEMAIL_ID FROM EMAIL WHERE CCOMPANY_ID = @CCOMPANY_ID", poParam)(0).CEMAIL_ID
            Return loRtn
        End Function

        ''' <summary>The e-mail format kept in SYSTEM_PARAMETER under the id pcFormatId; an error when there is none.</summary>
        Public Function getEmailFormat(pcFormatId As String) As BPR00100DTO
            Return DbHelper.GetRecord(Of BPR00100DTO)("SELECT CPARAMETER_ID AS CEMAIL_FORMAT_ID, CVALUE AS CEMAIL_FORMAT FROM SYSTEM_PARAMETER " &
                "WHERE CPARAMETER_ID = @CEMAIL_FORMAT_ID", New With {.CEMAIL_FORMAT_ID = pcFormatId})
        End Function

    End Class

End Namespace
