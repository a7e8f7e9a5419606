Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports BPT00100Back
Imports BPT00400Back
Imports BPT00400Common

''' <summary>The e-form programs BPT00100-BPT00400: the operations they share run over each of them.</summary>
Public Class BPTTests

    ''' <summary>Runs EForm with the program's own types: its contracts, record, pick-list, row and work-row types.</summary>
    <Theory>
    <InlineData("BPT00100"), InlineData("BPT00200"), InlineData("BPT00210"), InlineData("BPT00300"), InlineData("BPT00310"), InlineData("BPT00400")>
    Public Sub EFormIsKeptMovedThroughItsWorkflowAndListed(pcProgram As String)
        ' Six type arguments, in the order of EForm's generic parameters: contract, streaming
        ' contract, record, pick-list row, list row and work row. Type.GetType with True throws
        ' when any of the first five names cannot be resolved, so a program lacking one fails its
        ' case at once. The sixth uses the non-throwing overload, which yields Nothing when the
        ' program has no CommonDTO, and If then falls back to EFormWorkDTO.
        Dim laTypes = {$"IXVEVIK.I{pcProgram}Service, IXVEVIK", $"IXVEVIK.I{pcProgram}StreamingService, IXVEVIK", $"{pcProgram}Back.{pcProgram}DTO, IXVEVIK.Back",
                       $"{pcProgram}Common.ComboBoxDTO, IXVEVIK.Back", $"{pcProgram}Common.{pcProgram}StreamDTO, IXVEVIK.Back"}.Select(Function(n) Type.GetType(n, True)).
                       Concat({If(Type.GetType($"{pcProgram}Common.{pcProgram}CommonDTO, IXVEVIK.Back"), GetType(EFormWorkDTO))}).ToArray()
        Try
            ' EForm is private and shared, so it is looked up with NonPublic Or Static and invoked
            ' with no target. MakeGenericMethod checks each type against EForm's constraints, so a
            ' record type not derived from EFormDTO, or one without a parameterless constructor,
            ' is refused here.
            GetType(BPTTests).GetMethod(NameOf(EForm), BindingFlags.NonPublic Or BindingFlags.Static).MakeGenericMethod(laTypes).Invoke(Nothing, {pcProgram})
        Catch ex As TargetInvocationException
            ' Invoke wraps whatever EForm throws, including a failed Assert, in
            ' TargetInvocationException. Rethrowing the inner exception through
            ' ExceptionDispatchInfo reports the real failure with its own stack trace.
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

    ''' <summary>The operation pcOperation of contract T, called with paArgs; a fault comes out as itself.</summary>
    Private Shared Function Run(Of T)(poClient As T, pcOperation As String, ParamArray paArgs() As Object) As Object
        Try
            ' The operation is found by name alone, so the name must exist on T and must not be
            ' overloaded there. paArgs must match its parameters in count and order.
            Return GetType(T).GetMethod(pcOperation).Invoke(poClient, paArgs)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            ' Never reached, because Throw always raises. The line only gives the Catch path a
            ' value to return.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Calls the streaming operation pcCall by name on the program's streaming service and casts
    ''' its result to a WCF Message. paContext holds name and value pairs, given alternately, as
    ''' every call site passes them.
    ''' </summary>
    Private Shared Function Rows(Of TStream, TRow)(pcProgram As String, pcCall As String, ParamArray paContext() As String) As List(Of TRow)
        Return Stream(Of TStream, TRow)(pcProgram & "StreamingService", Function(c) CType(Run(c, pcCall), Channels.Message), paContext)
    End Function

    ''' <summary>Stores a property that user U1 sees, with two units, a tenant of the second, an approver (U1), the program's numbering and terms.</summary>
    Private Shared Sub Setup(pcCompany As String, pcProgram As String)
        ' The anonymous object supplies the @CCOMPANY_ID, @CPROPERTY_ID and @CCODE parameters. The
        ' program code serves at once as approval code, numbering code and e-form type.
        Dim loKey = New With {.CCOMPANY_ID = pcCompany, .CPROPERTY_ID = pcCompany & "P", .CCODE = pcProgram}
        ' Unit U2 is leased by tenant T1, and unit U1 has none; unit U1 and user U1 only share an
        ' id. Numbering with prefix EF, 4 digits and last number 7 gives the EF0008 checked later.
        ' CODE_LIST rows use the company id as language, so calls that take CLANG_ID pass the
        ' company.
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'Tower'); " &
            "INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES (@CCOMPANY_ID, 'U1', 'Ann'); " &
            "INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@CCOMPANY_ID, 'U1', @CPROPERTY_ID); " &
            "INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'B', 'F', 'U1', 'One'), " &
            "(@CCOMPANY_ID, @CPROPERTY_ID, 'B', 'F', 'U2', 'Two'); " &
            "INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, 'T1', 'Toko', 'B', 'F', 'U2'); " &
            "INSERT INTO ACTIVITY_APPROVAL_USER (CCOMPANY_ID, CAPPROVAL_CODE, CUSER_ID) VALUES (@CCOMPANY_ID, @CCODE, 'U1'); " &
            "INSERT INTO TRANS_CODE (CCOMPANY_ID, CTRANS_CODE, CPREFIX, NDIGITS, NLAST_NO) VALUES (@CCOMPANY_ID, @CCODE, 'EF', 4, 7); " &
            "INSERT INTO EFORM_TRANSACTION (CCOMPANY_ID, CTRANSACTION_CODE, CTRANSACTION_NAME, CTERM_CONDITION) VALUES (@CCOMPANY_ID, @CCODE, 'Form', 'Terms'); " &
            "INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES (@CCOMPANY_ID, 'EFORM_STATUS', 'APPROVED', 'Approved'), (@CCOMPANY_ID, 'EFORM_WORK_STATUS', 'OPEN', 'Open')", loKey)
    End Sub

    ''' <summary>
    ''' TDTO needs New because the test builds its own record keys. The remaining parameters only
    ''' fix the row types that the list calls read back.
    ''' </summary>
    Private Shared Sub EForm(Of TContract, TStream, TDTO As {EFormDTO, New}, TCombo As EFormComboDTO, TRow As EFormRowDTO, TWork As EFormWorkDTO)(pcProgram As String)
        ' Each program runs as its own company, so the six theory cases never share rows.
        Dim lcCompany = pcProgram, lcProperty = pcProgram & "P"
        Setup(lcCompany, pcProgram)
        Dim loClient = Client(Of TContract)(pcProgram & "Service")
        ' The same client also serves the generic record operations. DirectCast throws
        ' InvalidCastException if the contract does not implement R_IServicebase for TDTO.
        Dim loRecord = DirectCast(loClient, R_BackEnd.R_IServicebase(Of TDTO))
        ' Builds a new key for each call. EF0008 is the number that getReferenceNo hands out for
        ' this program.
        Dim FormKey = Function() New TDTO With {.CCOMPANY_ID = lcCompany, .CPROPERTY_ID = lcProperty, .CREFERENCE_NO = "EF0008", .CUSER_ID = "U1"}

        ' Defaults: the next number of the program's numbering, the terms of its e-form type.
        Dim loForm = CType(Run(loClient, "getReferenceNo", New TDTO With {.CCOMPANY_ID = lcCompany, .CPROPERTY_ID = lcProperty}), TDTO)
        ' Last number 7 plus one gives 8, padded to 4 digits as 0008, after prefix EF: EF0008.
        Assert.Equal("EF0008", loForm.CREFERENCE_NO)
        ' getDefaultTermCondition takes only the company id. The returned record carries the Terms
        ' text stored for the program's e-form type.
        loForm.CTERM_CONDITION = CType(Run(loClient, "getDefaultTermCondition", lcCompany), TDTO).CTERM_CONDITION
        loForm.CTENANT_ID = "T1"
        loForm.CUNIT_ID = "U2"
        ' The form is tied to tenant T1 and its unit U2. AddEditRead applies the description as an
        ' edit, and a newly stored form is in DRAFT.
        Dim loStored = AddEditRead(loRecord, loForm, Sub(f) f.CDESCRIPTION = "Fix the door")
        Assert.Equal({"Terms", "Fix the door", "DRAFT"}, {loStored.CTERM_CONDITION, loStored.CDESCRIPTION, loStored.CTRANS_STATUS})

        ' Workflow and its checks.
        Run(loClient, "doSubmitProcess", FormKey())
        ' Submit moves the form from DRAFT to OPEN, and approve moves it from OPEN to APPROVED.
        Run(loClient, "doApproveProcess", FormKey())
        Assert.Equal("APPROVED", loRecord.Svc_R_GetRecord(FormKey()).CTRANS_STATUS)
        ' Refusals name the current status, then the action: an approved form cannot be rejected.
        Assert.Contains("APPROVED: REJECT is refused", Fault(Sub() Run(loClient, "doRejectProcess", FormKey())))
        ' Only U1 may approve or reject, being the sole approver stored for the program. The form
        ' was not raised from tenant apps, so that check is False.
        Assert.Equal({True, False, False}, {CBool(Run(loClient, "getEnableApproveReject", "U1")), CBool(Run(loClient, "getEnableApproveReject", "U2")),
                                            CBool(Run(loClient, "checkEditFromTenantApps", FormKey()))})

        ' Lists.
        Assert.Equal(lcProperty, Rows(Of TStream, TCombo)(pcProgram, "getComboPropertyList", "CCOMPANY_ID", lcCompany, "CUSER_ID", "U1").Single().CCODE)
        ' Only U2 is returned, being the unit held by tenant T1.
        Assert.Equal("U2", Rows(Of TStream, TCombo)(pcProgram, "getComboUnitList", "CPROPERTY_ID", lcProperty, "CTENANT_ID", "T1").Single().CCODE)
        Assert.Equal("Toko", Rows(Of TStream, TRow)(pcProgram, "getTenantList", "CPROPERTY_ID", lcProperty).Single().CTENANT_NAME)
        ' The status name Approved comes from the EFORM_STATUS entry whose language is the company
        ' id.
        Dim loRow = Rows(Of TStream, TRow)(pcProgram, "getTransactionList", "CPROPERTY_ID", lcProperty, "CUSER_ID", "U1", "CLANG_ID", lcCompany).Single()
        Assert.Equal({"EF0008", "Toko", "Approved"}, {loRow.CREFERENCE_NO, loRow.CTENANT_NAME, loRow.CTRANS_STATUS_NAME})
        ' Only programs whose streaming contract declares getWorkingList run this part. For the
        ' others TWork is not used.
        If GetType(TStream).GetMethod("getWorkingList") IsNot Nothing Then
            ' loStored supplies the company, property, transaction code and reference number
            ' parameters, so the work row attaches to the stored form.
            Sql("INSERT INTO EFORM_WORK (CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, NSEQUENCE, CWORK_DESCRIPTION, CUSER_ID) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTRANSACTION_CODE, @CREFERENCE_NO, 1, 'Replace the lock', 'U1')", loStored)
            Dim loWork = Rows(Of TStream, TWork)(pcProgram, "getWorkingList", "CPROPERTY_ID", lcProperty, "CREFERENCE_NO", "EF0008", "CUSER_ID", "U1", "CLANG_ID", lcCompany).Single()
            ' The status name comes from EFORM_WORK_STATUS and the user name from USERS.
            Assert.Equal({"Replace the lock", "Open", "Ann"}, {loWork.CWORK_DESCRIPTION, loWork.CWORK_STATUS_NAME, loWork.CUSER_NAME})
        End If

        loRecord.Svc_R_Delete(FormKey())
        ' After the delete, reading the same key faults with not found.
        Assert.Contains("not found", Fault(Sub() loRecord.Svc_R_GetRecord(FormKey())))
    End Sub

    <Fact>
    Public Sub RejectedEFormIsRedraftedAndEachStepIsLogged()
        ' Reuses the BPT00400 test data layout under company BPT1; the form key R1 bypasses the
        ' numbering.
        Setup("BPT1", "BPT00100")
        Dim loClient = Client(Of IBPT00100Service)("BPT00100Service")
        Dim FormKey = Function() New BPT00100DTO With {.CCOMPANY_ID = "BPT1", .CPROPERTY_ID = "BPT1P", .CREFERENCE_NO = "R1", .CUSER_ID = "U1"}
        loClient.Svc_R_Save(FormKey(), eCRUDMode.AddMode)

        ' A DRAFT form cannot be approved before it is submitted.
        Assert.Contains("DRAFT: APPROVE is refused", Fault(Sub() loClient.doApproveProcess(FormKey())))
        loClient.doSubmitProcess(FormKey())
        ' After submit the form is OPEN, and a second submit is refused.
        Assert.Contains("OPEN: SUBMIT is refused", Fault(Sub() loClient.doSubmitProcess(FormKey())))
        loClient.doRejectProcess(FormKey())
        ' Reject and then redraft bring the form back to DRAFT.
        loClient.doRedraftProcess(FormKey())
        Assert.Equal("DRAFT", loClient.Svc_R_GetRecord(FormKey()).CTRANS_STATUS)
        Assert.Contains("DRAFT: REDRAFT is refused", Fault(Sub() loClient.doRedraftProcess(FormKey())))
        ' The log holds exactly the three accepted actions in the order they ran: ROWID order
        ' follows insertion. None of the refused attempts wrote a row.
        Assert.Equal({"SUBMIT", "REJECT", "REDRAFT"}, DbHelper.Query(Of BFValue(Of String))(
            "SELECT CACTION AS VALUE FROM ACTIVITY_APPROVAL_LOG WHERE CREFERENCE_NO = 'R1' AND CCOMPANY_ID = 'BPT1' AND CUSER_ID = 'U1' ORDER BY ROWID", Nothing).
            Select(Function(r) r.VALUE))
        ' A reference that was never stored faults with not found, even without a user on the key.
        Assert.Contains("not found", Fault(Sub() loClient.doSubmitProcess(New BPT00100DTO With {.CCOMPANY_ID = "BPT1", .CPROPERTY_ID = "BPT1P", .CREFERENCE_NO = "R9"})))
    End Sub

    <Fact>
    Public Sub DefaultsFaultWithoutNumberingOrTermsAndTenantAppsFormsAreMarked()
        Dim loClient = Client(Of IBPT00100Service)("BPT00100Service")
        ' Company BPT2 has no Setup, so no numbering row and no e-form terms exist for it.
        Assert.Contains("no document numbering", Fault(Sub() loClient.getReferenceNo(New BPT00100DTO With {.CCOMPANY_ID = "BPT2", .CPROPERTY_ID = "BPT2P"})))
        Assert.Contains("not found", Fault(Sub() loClient.getDefaultTermCondition("BPT2")))
        ' LTENANT_APPS set to 1 marks the form as raised from tenant apps.
        Sql("INSERT INTO EFORM (CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, LTENANT_APPS) VALUES ('BPT2', 'BPT2P', 'BPT00100', 'A1', 1)")
        Assert.True(loClient.checkEditFromTenantApps(New BPT00100DTO With {.CCOMPANY_ID = "BPT2", .CPROPERTY_ID = "BPT2P", .CREFERENCE_NO = "A1"}))
    End Sub

    <Fact>
    Public Sub OvertimeRequestKeepsItsTypeFromTheTypesOfTheUsersCompany()
        Setup("BPT4", "BPT00400")
        ' NI belongs to another company and must not appear.
        Sql("INSERT INTO OVERTIME_TYPE (CCOMPANY_ID, COVERTIME_CODE, COVERTIME_NAME) VALUES ('BPT4', 'WE', 'Weekend'), ('BPT5', 'NI', 'Night')")
        ' The context passes only the user. The single WE row shows the list is taken from U1's
        ' company, BPT4.
        Assert.Equal("WE", Stream(Of IBPT00400StreamingService, ComboBoxDTO)("BPT00400StreamingService", Function(c) c.getComboOvertimeList(), "CUSER_ID", "U1").Single().CCODE)
        ' AddEditRead sets the overtime code as an edit; the assert checks it is kept.
        Dim loStored = AddEditRead(Client(Of IBPT00400Service)("BPT00400Service"), New BPT00400DTO With {.CCOMPANY_ID = "BPT4", .CPROPERTY_ID = "BPT4P", .CREFERENCE_NO = "O1"},
                                   Sub(f) f.COVERTIME_CODE = "WE")
        Assert.Equal("WE", loStored.COVERTIME_CODE)
    End Sub

End Class
