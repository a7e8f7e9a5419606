Namespace IXVEVIKBack

    ''' <summary>An e-form of a property (table EFORM): the record of every BPT program. CUSER_ID is the user who acts, CLANG_ID the language of the lists.</summary>
    Public Class EFormDTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTRANSACTION_CODE As String
        Public Property CREFERENCE_NO As String
        Public Property CREFERENCE_DATE As String
        Public Property CTENANT_ID As String
        Public Property CUNIT_ID As String
        Public Property CDESCRIPTION As String
        Public Property CTERM_CONDITION As String
        Public Property CTRANS_STATUS As String
        Public Property CWORK_STATUS As String
        Public Property LTENANT_APPS As Boolean
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
    End Class

    ''' <summary>A row of an e-form pick-list (property, unit, overtime type).</summary>
    Public Class EFormComboDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the transaction list (an e-form, its status named in the user's language) or of the tenant list (the tenant columns alone).</summary>
    Public Class EFormRowDTO
        Public Property CREFERENCE_NO As String
        Public Property CREFERENCE_DATE As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CUNIT_ID As String
        Public Property CDESCRIPTION As String
        Public Property CTRANS_STATUS As String
        Public Property CTRANS_STATUS_NAME As String
        Public Property CWORK_STATUS As String
    End Class

    ''' <summary>A row of the working list: one step of the work an e-form asks for (table EFORM_WORK).</summary>
    Public Class EFormWorkDTO
        Public Property CREFERENCE_NO As String
        Public Property NSEQUENCE As Integer
        Public Property CWORK_DESCRIPTION As String
        Public Property CWORK_STATUS As String
        Public Property CWORK_STATUS_NAME As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
    End Class

    ''' <summary>
    ''' What the e-form programs (BPT) share: each program's CLS names its transaction code (its program id, a code of
    ''' EFORM_TRANSACTION, TRANS_CODE and ACTIVITY_APPROVAL too) and its own record columns, and inherits these operations.
    ''' Workflow: submit moves DRAFT to OPEN, approve and reject move OPEN to APPROVED and REJECTED, redraft moves OPEN or
    ''' REJECTED back to DRAFT; each step is logged in ACTIVITY_APPROVAL_LOG.
    ''' </summary>
    Public MustInherit Class EFormCLS(Of TDTO As {EFormDTO, New}, TCombo As New, TRow As New, TWork As New)

        Private Const BY_KEY As String =
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTRANSACTION_CODE = @CTRANSACTION_CODE AND CREFERENCE_NO = @CREFERENCE_NO"
        Private ReadOnly mcTransactionCode As String
        Private ReadOnly maColumns As String()

        ''' <param name="paColumns">The columns of EFORM the program's record adds to the shared ones.</param>
        Protected Sub New(pcTransactionCode As String, ParamArray paColumns() As String)
            mcTransactionCode = pcTransactionCode
            maColumns = {"CREFERENCE_DATE", "CTENANT_ID", "CUNIT_ID", "CDESCRIPTION", "CTERM_CONDITION"}.Concat(paColumns).ToArray()
        End Sub

        ''' <summary>poEntity, given the program's transaction code.</summary>
        Private Function Coded(poEntity As TDTO) As TDTO
            poEntity.CTRANSACTION_CODE = mcTransactionCode
            Return poEntity
        End Function

        Private ReadOnly Property SelectRecord As String
            Get
                Return $"SELECT CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, {String.Join(", ", maColumns)}, CTRANS_STATUS, CWORK_STATUS, LTENANT_APPS FROM EFORM " & BY_KEY
            End Get
        End Property

        Public Function R_GetRecord(poEntity As TDTO) As TDTO
            Return DbHelper.GetRecord(Of TDTO)(SelectRecord, Coded(poEntity))
        End Function

        Public Function R_Save(poEntity As TDTO, poCRUDMode As eCRUDMode) As TDTO
            Return DbHelper.SaveRecord(Coded(poEntity), poCRUDMode, SelectRecord,
                $"INSERT INTO EFORM (CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, CCREATE_BY, {String.Join(", ", maColumns)}) " &
                $"VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTRANSACTION_CODE, @CREFERENCE_NO, @CUSER_ID, @{String.Join(", @", maColumns)})",
                $"UPDATE EFORM SET {String.Join(", ", maColumns.Select(Function(c) c & " = @" & c))} " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As TDTO)
            DbHelper.Execute("DELETE FROM EFORM " & BY_KEY, Coded(poEntity))
        End Sub

        ''' <summary>The default terms of the program's e-form type in company pcCompanyId (EFORM_TRANSACTION).</summary>
        Public Function getDefaultTermCondition(pcCompanyId As String) As TDTO
            Return DbHelper.GetRecord(Of TDTO)(
                "SELECT CCOMPANY_ID, CTRANSACTION_CODE, CTERM_CONDITION FROM EFORM_TRANSACTION WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTRANSACTION_CODE = @CTRANSACTION_CODE",
                Coded(New TDTO With {.CCOMPANY_ID = pcCompanyId}))
        End Function

        ''' <summary>poEntity with the next reference number of the program's document numbering (TRANS_CODE), which it takes.</summary>
        Public Function getReferenceNo(poEntity As TDTO) As TDTO
            Const BY_CODE As String = " WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTRANS_CODE = @CTRANSACTION_CODE"
            If DbHelper.Execute("UPDATE TRANS_CODE SET NLAST_NO = NLAST_NO + 1" & BY_CODE, Coded(poEntity)) = 0 Then
                Throw New Exception($"Transaction {mcTransactionCode} has no document numbering.")
            End If
            poEntity.CREFERENCE_NO = Scalar(Of String)("SELECT IFNULL(CPREFIX, '') || printf('%0' || NDIGITS || 'd', NLAST_NO) AS VALUE FROM TRANS_CODE" & BY_CODE, poEntity)
            Return poEntity
        End Function

        Public Sub doSubmitProcess(poEntity As TDTO)
            Move(poEntity, "SUBMIT", "OPEN", "DRAFT")
        End Sub

        Public Sub doApproveProcess(poEntity As TDTO)
            Move(poEntity, "APPROVE", "APPROVED", "OPEN")
        End Sub

        Public Sub doRejectProcess(poEntity As TDTO)
            Move(poEntity, "REJECT", "REJECTED", "OPEN")
        End Sub

        Public Sub doRedraftProcess(poEntity As TDTO)
            Move(poEntity, "REDRAFT", "DRAFT", "OPEN", "REJECTED")
        End Sub

        ''' <summary>Sets the stored e-form's status to pcStatus when it is one of paFrom, and logs the step pcAction of poEntity.CUSER_ID.</summary>
        Private Sub Move(poEntity As TDTO, pcAction As String, pcStatus As String, ParamArray paFrom() As String)
            Dim loRecord = R_GetRecord(poEntity)
            If Not paFrom.Contains(loRecord.CTRANS_STATUS) Then Throw New Exception($"The e-form is {loRecord.CTRANS_STATUS}: {pcAction} is refused.")
            loRecord.CTRANS_STATUS = pcStatus
            loRecord.CUSER_ID = poEntity.CUSER_ID
            DbHelper.Execute("UPDATE EFORM SET CTRANS_STATUS = @CTRANS_STATUS " & BY_KEY, loRecord)
            DbHelper.Execute("INSERT INTO ACTIVITY_APPROVAL_LOG (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID, CACTION, CTRANSACTION_CODE, CREFERENCE_NO) " &
                             "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CUSER_ID, @CACTION, @CTRANSACTION_CODE, @CREFERENCE_NO)",
                             New With {loRecord.CCOMPANY_ID, loRecord.CPROPERTY_ID, loRecord.CUSER_ID, .CACTION = pcAction, loRecord.CTRANSACTION_CODE, loRecord.CREFERENCE_NO})
        End Sub

        ''' <summary>Whether user pcUserId approves the program's e-forms (ACTIVITY_APPROVAL_USER).</summary>
        Public Function getEnableApproveReject(pcUserId As String) As Boolean
            Return Scalar(Of Boolean)("SELECT EXISTS (SELECT 1 FROM ACTIVITY_APPROVAL_USER WHERE CUSER_ID = @CUSER_ID AND CAPPROVAL_CODE = @CTRANSACTION_CODE) AS VALUE",
                                      Coded(New TDTO With {.CUSER_ID = pcUserId}))
        End Function

        ''' <summary>Whether the stored e-form was entered through the tenant apps.</summary>
        Public Function checkEditFromTenantApps(poEntity As TDTO) As Boolean
            Return R_GetRecord(poEntity).LTENANT_APPS
        End Function

        Public Function getComboPropertyList(poEntity As TDTO) As List(Of TCombo)
            Return DbHelper.Query(Of TCombo)(DbHelper.USER_PROPERTY_LIST, poEntity)
        End Function

        ''' <summary>The units of the property; only the tenant's unit when CTENANT_ID is given.</summary>
        Public Function getComboUnitList(poEntity As TDTO) As List(Of TCombo)
            Return DbHelper.Query(Of TCombo)(
                "SELECT U.CUNIT_ID AS CCODE, U.CUNIT_NAME AS CNAME FROM UNIT U WHERE U.CPROPERTY_ID = @CPROPERTY_ID AND (@CTENANT_ID IS NULL OR EXISTS " &
                "(SELECT 1 FROM TENANT T WHERE T.CCOMPANY_ID = U.CCOMPANY_ID AND T.CPROPERTY_ID = U.CPROPERTY_ID AND T.CTENANT_ID = @CTENANT_ID " &
                "AND T.CBUILDING_ID = U.CBUILDING_ID AND T.CFLOOR_ID = U.CFLOOR_ID AND T.CUNIT_ID = U.CUNIT_ID)) ORDER BY U.CUNIT_ID", poEntity)
        End Function

        Public Function getTenantList(poEntity As TDTO) As List(Of TRow)
            Return DbHelper.Query(Of TRow)(EFORM_TENANT_LIST, poEntity)
        End Function

        ''' <summary>The program's e-forms of the property, when user CUSER_ID sees it; status names in CLANG_ID.</summary>
        Public Function getTransactionList(poEntity As TDTO) As List(Of TRow)
            Return DbHelper.Query(Of TRow)(
                "SELECT E.CREFERENCE_NO, E.CREFERENCE_DATE, E.CTENANT_ID, T.CTENANT_NAME, E.CUNIT_ID, E.CDESCRIPTION, E.CTRANS_STATUS, C.CNAME AS CTRANS_STATUS_NAME, " &
                "E.CWORK_STATUS FROM EFORM E JOIN USER_PROPERTY P ON P.CCOMPANY_ID = E.CCOMPANY_ID AND P.CPROPERTY_ID = E.CPROPERTY_ID AND P.CUSER_ID = @CUSER_ID " &
                "LEFT JOIN TENANT T ON T.CCOMPANY_ID = E.CCOMPANY_ID AND T.CPROPERTY_ID = E.CPROPERTY_ID AND T.CTENANT_ID = E.CTENANT_ID " &
                "LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'EFORM_STATUS' AND C.CCODE = E.CTRANS_STATUS " &
                "WHERE E.CPROPERTY_ID = @CPROPERTY_ID AND E.CTRANSACTION_CODE = @CTRANSACTION_CODE ORDER BY E.CREFERENCE_NO", Coded(poEntity))
        End Function

        ''' <summary>The work steps of e-form CREFERENCE_NO, when user CUSER_ID sees its property; status names in CLANG_ID.</summary>
        Public Function getWorkingList(poEntity As TDTO) As List(Of TWork)
            Return DbHelper.Query(Of TWork)(
                "SELECT W.CREFERENCE_NO, W.NSEQUENCE, W.CWORK_DESCRIPTION, W.CWORK_STATUS, C.CNAME AS CWORK_STATUS_NAME, W.CUSER_ID, S.CUSER_NAME FROM EFORM_WORK W " &
                "JOIN USER_PROPERTY P ON P.CCOMPANY_ID = W.CCOMPANY_ID AND P.CPROPERTY_ID = W.CPROPERTY_ID AND P.CUSER_ID = @CUSER_ID " &
                "LEFT JOIN USERS S ON S.CCOMPANY_ID = W.CCOMPANY_ID AND S.CUSER_ID = W.CUSER_ID " &
                "LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'EFORM_WORK_STATUS' AND C.CCODE = W.CWORK_STATUS " &
                "WHERE W.CPROPERTY_ID = @CPROPERTY_ID AND W.CTRANSACTION_CODE = @CTRANSACTION_CODE AND W.CREFERENCE_NO = @CREFERENCE_NO ORDER BY W.NSEQUENCE", Coded(poEntity))
        End Function

    End Class

End Namespace
