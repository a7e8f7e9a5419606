Imports BPF00900Back
Imports BPI00100Common
Imports BPI00200Common
Imports BPR00100Back
Imports BPR00100Common

''' <summary>The BPF00900 checks, the e-form inquiries BPI00100 and BPI00200 and the e-form report BPR00100.</summary>
Public Class BPITests

    ''' <summary>
    ''' Property pcId & "P" of company pcId, seen by user pcId & "U", with e-form types T1, T2, tenants TA, TB, units U1, U2 and
    ''' four e-forms (type, month, tenant, unit, status, work status): R1 T1 01 TA U2 DRAFT OPEN, R2 T2 02 TA U1 APPROVED
    ''' INPROGRESS, R3 T1 03 TB U1 CLOSED CLOSED, R4 T2 04 TB U2 REJECTED OPEN. Status names in language pcId & "L", none for CLOSED.
    ''' </summary>
    Private Shared Sub EForms(pcId As String)
        ' The anonymous object supplies the @C, @P, @U and @L parameters used throughout the batch
        ' on the next line. Its statements are separated by semicolons and run in one Sql call.
        Dim loIds = New With {.C = pcId, .P = pcId & "P", .U = pcId & "U", .L = pcId & "L"}
        Sql("INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@C, @P, 'Tower'); " &
            "INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES (@C, @U, 'Una'); INSERT INTO USER_PROPERTY (CCOMPANY_ID, CUSER_ID, CPROPERTY_ID) VALUES (@C, @U, @P); " &
            "INSERT INTO EFORM_TRANSACTION (CCOMPANY_ID, CTRANSACTION_CODE, CTRANSACTION_NAME) VALUES (@C, 'T1', 'Move in'), (@C, 'T2', 'Renovation'); " &
            "INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CUNIT_ID) VALUES (@C, @P, 'TA', 'Ann', 'U2'), (@C, @P, 'TB', 'Bob', 'U1'); " &
            "INSERT INTO UNIT (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_TYPE) VALUES (@C, @P, 'B', 'F', 'U1', 'STUDIO'), " &
            "(@C, @P, 'B', 'F', 'U2', 'LOFT'), (@C, @P, 'B', 'F', 'U3', 'STUDIO'); " &
            "INSERT INTO EFORM (CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, CREFERENCE_DATE, CTENANT_ID, CUNIT_ID, CTRANS_STATUS, CWORK_STATUS) VALUES " &
            "(@C, @P, 'T1', 'R1', '20250105', 'TA', 'U2', 'DRAFT', 'OPEN'), (@C, @P, 'T2', 'R2', '20250210', 'TA', 'U1', 'APPROVED', 'INPROGRESS'), " &
            "(@C, @P, 'T1', 'R3', '20250315', 'TB', 'U1', 'CLOSED', 'CLOSED'), (@C, @P, 'T2', 'R4', '20250401', 'TB', 'U2', 'REJECTED', 'OPEN'); " &
            "INSERT INTO CODE_LIST (CLANG_ID, CCLASS_ID, CCODE, CNAME) VALUES (@L, 'EFORM_STATUS', 'DRAFT', 'Draft'), (@L, 'EFORM_STATUS', 'APPROVED', 'Approved'), " &
            "(@L, 'EFORM_STATUS', 'REJECTED', 'Rejected'), (@L, 'EFORM_WORK_STATUS', 'OPEN', 'Open')", loIds)
    End Sub

    ''' <summary>
    ''' Turns on all four transaction-status flags. It is shared by the inquiry and report tests,
    ''' which add their own type, unit or work-status flags to it.
    ''' </summary>
    Private Shared ReadOnly maAllStatuses As String() = {"LDRAFT", "true", "LAPPROVED", "true", "LCLOSED", "true", "LREJECTED", "true"}

    <Fact>
    Public Sub CaptainAndUserAreCheckedAndTheActiveDateRead()
        EForms("BPF1")
        Dim loClient = Client(Of IBPF00900Service)("BPF00900Service")
        Dim User = Function(pcUser As String) New BPF00900DTO With {.CCOMPANY_ID = "BPF1", .CPROPERTY_ID = "BPF1P", .CUSER_ID = pcUser}

        ' captainValidate returns 1 for the seeded user and 0 for BPF1X, which was never inserted.
        Assert.Equal({1, 0}, {loClient.captainValidate(User("BPF1U")), loClient.captainValidate(User("BPF1X"))})
        loClient.userValidate(User("BPF1U"))
        ' The failure message names both the unknown user and the company.
        Assert.Contains("BPF1X is not a user of company BPF1", Fault(Sub() loClient.userValidate(User("BPF1X"))))
        ' With no ACTIVE_DATE parameter stored, the active date is today formatted as yyyyMMdd.
        Assert.Equal(Date.Today.ToString("yyyyMMdd"), loClient.RSP_GF_GET_ACTIVE_DATE(User("BPF1U")).CACTIVE_DATE)
        ' A stored ACTIVE_DATE parameter takes precedence over today's date.
        Sql("INSERT INTO SYSTEM_PARAMETER (CPARAMETER_ID, CVALUE) VALUES ('ACTIVE_DATE', '20240131')")
        Try
            Assert.Equal("20240131", loClient.RSP_GF_GET_ACTIVE_DATE(User("BPF1U")).CACTIVE_DATE)
        Finally
            ' The parameter row has no company key, so it is removed in Finally. Otherwise later
            ' active-date reads would still return the stored value instead of today, even if the
            ' assertion failed.
            Sql("DELETE FROM SYSTEM_PARAMETER WHERE CPARAMETER_ID = 'ACTIVE_DATE'")
        End Try
    End Sub

    <Fact>
    Public Sub EFormInquiryFiltersTypePeriodAndStatusesAndNamesThemWithItsPickLists()
        EForms("BPI1")
        ' Every inquiry sends the property and the status-name language. Each case then adds its
        ' own flags.
        Dim Inquiry = Function(paContext As String()) BPMTests.Rows(Of IBPI00100StreamingService, BPI00100StreamDTO)("GenerateInquiry",
            {"CPROPERTY_ID", "BPI1P", "CLANGUAGE_ID", "BPI1L"}.Concat(paContext).ToArray())
        ' All statuses, all e-form types and all three work statuses are enabled, so nothing is
        ' filtered out.
        Dim laAll = maAllStatuses.Concat({"LALL_EFORM", "true", "LWORK_OPEN", "true", "LWORK_INPROGRESS", "true", "LWORK_CLOSED", "true"}).ToArray()

        Dim loAll = Inquiry(laAll)
        ' Rows come grouped by e-form type: T1's R1 and R3 before T2's R2 and R4. CLOSED has no
        ' name in the seeded language, so R3's status name is empty.
        Assert.Equal({"R1 Draft", "R3 ", "R2 Approved", "R4 Rejected"}, loAll.Select(Function(r) r.CREFERENCE_NO & " " & r.CTRANS_STATUS_NAME))
        Assert.Equal({"Move in", "Ann", "Open"}, {loAll(0).CTRANSACTION_NAME, loAll(0).CTENANT_NAME, loAll(0).CWORK_STATUS_NAME})
        ' Enabling the period keeps the second- and third-month e-forms R2 and R3, still in type
        ' order.
        Assert.Equal({"R3", "R2"}, Inquiry(laAll.Concat({"LENABLE_EFORM_PERIOD", "true", "CPERIOD_FROM", "202502", "CPERIOD_TO", "202503"}).ToArray()).Select(Function(r) r.CREFERENCE_NO))
        ' Without LALL_EFORM the type filter T1 applies. R3 has an enabled status (CLOSED) but its
        ' work status CLOSED is not enabled, so only R1 passes.
        Assert.Equal({"R1"}, Inquiry({"CTRANSACTION_CODE", "T1", "LDRAFT", "true", "LCLOSED", "true", "LWORK_OPEN", "true"}).Select(Function(r) r.CREFERENCE_NO))
        ' Within T2, R4 is REJECTED, a status not enabled here, so only the approved R2 remains.
        Assert.Equal({"R2"}, Inquiry({"CTRANSACTION_CODE", "T2", "LAPPROVED", "true", "LWORK_OPEN", "true", "LWORK_INPROGRESS", "true"}).Select(Function(r) r.CREFERENCE_NO))

        Assert.Equal({"BPI1P"}, BPMTests.Rows(Of IBPI00100StreamingService, BPI00100StreamDTO)("GetCmbProperty", "CCOMPANY_ID", "BPI1", "CUSER_ID", "BPI1U").Select(Function(r) r.CCODE))
        Assert.Equal({"T1 Move in", "T2 Renovation"}, BPMTests.Rows(Of IBPI00100StreamingService, BPI00100StreamDTO)("GetCmbEFormType", "CPROPERTY_ID", "BPI1P").Select(Function(r) r.CCODE & " " & r.CNAME))
    End Sub

    <Fact>
    Public Sub TenantInquiryFiltersByTenantOrTypeOnlyWithItsLists()
        EForms("BPI2")
        ' This inquiry takes its language as CLANG_ID and a filter kind with a value, rather than
        ' flags.
        Dim Inquiry = Function(pcBy As String, pcValue As String) BPMTests.Rows(Of IBPI00200StreamingService, BPI00200StreamDTO)("GenerateInquiry",
            "CPROPERTY_ID", "BPI2P", "CLANG_ID", "BPI2L", "CFILTER_BY", pcBy, "CFILTER_VALUE", pcValue)

        Assert.Equal({"R1 Draft", "R2 Approved"}, Inquiry("TENANT", "TA").Select(Function(r) r.CREFERENCE_NO & " " & r.CTRANS_STATUS_NAME))
        Assert.Equal({"R2", "R4"}, Inquiry("TRANSACTION_TYPE", "T2").Select(Function(r) r.CREFERENCE_NO))
        ' A UNIT filter returns no rows even though R2 and R3 are in U1. Only the tenant and
        ' transaction-type kinds select anything.
        Assert.Empty(Inquiry("UNIT", "U1"))

        Assert.Equal({"BPI2P"}, BPMTests.Rows(Of IBPI00200StreamingService, BPI00200StreamDTO)("GetCmbProperty", "CCOMPANY_ID", "BPI2", "CUSER_ID", "BPI2U").Select(Function(r) r.CCODE))
        Assert.Equal({"T1", "T2"}, BPMTests.Rows(Of IBPI00200StreamingService, BPI00200StreamDTO)("GetCmbTransactionType", "CPROPERTY_ID", "BPI2P").Select(Function(r) r.CCODE))
        Assert.Equal({"TA Ann", "TB Bob"}, BPMTests.Rows(Of IBPI00200StreamingService, BPI00200StreamDTO)("getTenantList", "CPROPERTY_ID", "BPI2P").Select(Function(r) r.CTENANT_ID & " " & r.CTENANT_NAME))
    End Sub

    <Fact>
    Public Sub EFormReportFiltersAndGroupsItsEForms()
        EForms("BPR1")
        ' Each report call covers the whole year's periods, so only the flags added per case
        ' narrow the result.
        Dim Report = Function(paContext As String()) BPMTests.Rows(Of IBPR00100StreamingService, BPR00100CommonDTO)("getReport",
            {"CPROPERTY_ID", "BPR1P", "CLANG_ID", "BPR1L", "CPERIOD_FROM", "202501", "CPERIOD_TO", "202512"}.Concat(paContext).ToArray()).Select(Function(r) r.CREFERENCE_NO)
        Dim laAll = maAllStatuses.Concat({"LALL_EFORM", "true", "LALL_UNIT", "true"}).ToArray()

        ' The default report type orders by e-form type, as the inquiry does.
        Assert.Equal({"R1", "R3", "R2", "R4"}, Report(laAll))
        ' The TENANT report type orders by tenant: TA's R1 and R2, then TB's R3 and R4.
        Assert.Equal({"R1", "R2", "R3", "R4"}, Report(laAll.Concat({"CREPORT_TYPE", "TENANT"}).ToArray()))
        ' The UNIT report type orders by unit: U1's R2 and R3, then U2's R1 and R4.
        Assert.Equal({"R2", "R3", "R1", "R4"}, Report(laAll.Concat({"CREPORT_TYPE", "UNIT"}).ToArray()))
        ' Without LALL_EFORM and LALL_UNIT the type and unit filters take effect; T1 in U1 is only
        ' R3.
        Assert.Equal({"R3"}, Report(maAllStatuses.Concat({"CTRANSACTION_CODE", "T1", "CUNIT_ID", "U1"}).ToArray()))
        Assert.Equal({"R3", "R4"}, Report(laAll.Concat({"CTENANT_ID", "TB"}).ToArray()))
        Assert.Equal({"R4"}, Report(laAll.Concat({"CREFERENCE_NO", "R4"}).ToArray()))
        ' The period keys appended after the full-year defaults are the ones that take effect,
        ' narrowing the result to R3 and R2.
        Assert.Equal({"R3", "R2"}, Report(laAll.Concat({"CPERIOD_FROM", "202502", "CPERIOD_TO", "202503"}).ToArray()))
        Assert.Equal({"R1"}, Report({"LDRAFT", "true", "LALL_EFORM", "true", "LALL_UNIT", "true"}))
    End Sub

    <Fact>
    Public Sub EFormReportSubReportsAreItsWorkStepsAndApprovalHistory()
        EForms("BPR2")
        ' R1's steps are inserted with sequence 2 before sequence 1, and step 1 has no user. The
        ' R3 step must not show up in R1's sub-report.
        Sql("INSERT INTO EFORM_WORK (CCOMPANY_ID, CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, NSEQUENCE, CWORK_DESCRIPTION, CWORK_STATUS, CUSER_ID) VALUES " &
            "('BPR2', 'BPR2P', 'T1', 'R1', 2, 'Paint', 'CLOSED', 'BPR2U'), ('BPR2', 'BPR2P', 'T1', 'R1', 1, 'Clean', 'OPEN', NULL), ('BPR2', 'BPR2P', 'T1', 'R3', 1, 'Fix', 'OPEN', NULL)")
        ' R1's log rows are inserted out of time order, and one row belongs to R3.
        Sql("INSERT INTO ACTIVITY_APPROVAL_LOG (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID, CACTION, CTRANSACTION_CODE, CREFERENCE_NO, DLOG_TIME) VALUES " &
            "('BPR2', 'BPR2P', 'BPR2U', 'APPROVE', 'T1', 'R1', '2025-01-09 08:00:00'), ('BPR2', 'BPR2P', 'BPR2U', 'SUBMIT', 'T1', 'R1', '2025-01-05 08:00:00'), " &
            "('BPR2', 'BPR2P', 'BPR2U', 'REJECT', 'T1', 'R1', '2025-01-06 08:00:00'), ('BPR2', 'BPR2P', 'BPR2U', 'REDRAFT', 'T1', 'R1', '2025-01-07 08:00:00'), " &
            "('BPR2', 'BPR2P', 'BPR2U', 'SUBMIT', 'T1', 'R3', '2025-01-08 08:00:00')")
        Dim laR1 = {"CPROPERTY_ID", "BPR2P", "CTRANSACTION_CODE", "T1", "CREFERENCE_NO", "R1", "CLANG_ID", "BPR2L"}

        Dim loWork = BPMTests.Rows(Of IBPR00100StreamingService, BPR00100CommonDTO)("getSubReport", laR1)
        ' Steps come back ordered by sequence. CLOSED has no work-status name in this language and
        ' the NULL user has no name, which leaves the empty gaps in the expected strings.
        Assert.Equal({"1 Clean Open ", "2 Paint  Una"}, loWork.Select(Function(r) $"{r.NSEQUENCE} {r.CWORK_DESCRIPTION} {r.CWORK_STATUS_NAME} {r.CUSER_NAME}"))
        Dim History = Function(pcOnly As String) BPMTests.Rows(Of IBPR00100StreamingService, BPR00100CommonDTO)("getSubReport2", laR1.Concat({"LAPPROVAL_ONLY", pcOnly}).ToArray())
        ' The full history is ordered by log time, not by insertion order, and leaves out R3's
        ' submit.
        Assert.Equal({"SUBMIT", "REJECT", "REDRAFT", "APPROVE"}, History("false").Select(Function(r) r.CACTION))
        ' With LAPPROVAL_ONLY on, only the REJECT and APPROVE actions remain, each named with the
        ' acting user.
        Assert.Equal({"REJECT Una", "APPROVE Una"}, History("true").Select(Function(r) r.CACTION & " " & r.CUSER_NAME))
    End Sub

    <Fact>
    Public Sub EFormReportPickListsLookupsAndEmailFormat()
        EForms("BPR3")
        Dim List = Function(pcCall As String, paContext As String()) BPMTests.Rows(Of IBPR00100StreamingService, BPR00100CommonDTO)(pcCall, paContext)
        Dim Combo = Function(pcCall As String, paContext As String()) BPMTests.Rows(Of IBPR00100StreamingService, ComboBoxDTO)(pcCall, paContext).Select(Function(r) r.CCODE)

        Assert.Equal({"BPR3P"}, Combo("GetCmbProperty", {"CCOMPANY_ID", "BPR3", "CUSER_ID", "BPR3U"}))
        Assert.Equal({"T1", "T2"}, Combo("GetCmbEFormType", {"CPROPERTY_ID", "BPR3P"}))
        ' The three units yield two distinct unit types, listed in code order.
        Assert.Equal({"LOFT", "STUDIO"}, Combo("GetCmbUnitType", {"CPROPERTY_ID", "BPR3P"}))
        Assert.Equal({"R2", "R4"}, List("geteFormLookupList", {"CPROPERTY_ID", "BPR3P", "CTRANSACTION_CODE", "T2"}).Select(Function(r) r.CREFERENCE_NO))
        Assert.Equal({"TA", "TB"}, List("getTenantLookupList", {"CPROPERTY_ID", "BPR3P"}).Select(Function(r) r.CTENANT_ID))
        ' U3 has no tenant and no e-form, yet the unit lookup still lists it.
        Assert.Equal({"U1 STUDIO", "U2 LOFT", "U3 STUDIO"}, List("getUnitLookupList", {"CPROPERTY_ID", "BPR3P"}).Select(Function(r) r.CUNIT_ID & " " & r.CUNIT_TYPE))

        ' BPR3 has e-mail ids 7 and 12. Company BPR4's 40 must not affect BPR3's next id.
        Sql("INSERT INTO SYSTEM_PARAMETER (CPARAMETER_ID, CVALUE) VALUES ('BPR3MAIL', 'PDF'); " &
            "INSERT INTO EMAIL (CCOMPANY_ID, CEMAIL_ID) VALUES ('BPR3', '7'), ('BPR3', '12'), ('BPR4', '40')")
        Dim loClient = Client(Of IBPR00100Service)("BPR00100Service")
        Assert.Equal("PDF", loClient.getEmailFormat("BPR3MAIL").CEMAIL_FORMAT)
        Dim loMail = loClient.getEmailIdAndFormat(New BPR00100DTO With {.CCOMPANY_ID = "BPR3", .CEMAIL_FORMAT_ID = "BPR3MAIL"})
        ' The next id is 13: the highest of BPR3's ids compared as numbers (12, not the text-wise
        ' greater 7) plus one.
        Assert.Equal({"13", "PDF"}, {loMail.CEMAIL_ID, loMail.CEMAIL_FORMAT})
        Assert.Contains("not found", Fault(Sub() loClient.getEmailFormat("BPR3NONE")))
    End Sub

End Class
