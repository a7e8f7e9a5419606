' Turns each call on IBPT00400Service into a call on BPT00400CLS. That covers record delete, fetch
' and save, the approve, reject, redraft and submit steps, and four lookups or checks. Every
' member creates its own BPT00400CLS and keeps nothing between calls, so any required order of
' calls, such as submit before approve, is left to the caller and to BPT00400CLS. Every member
' catches any exception from BPT00400CLS into an R_Exception and then calls
' ConvertAndThrowToServiceExceptionIfErrors. A failure therefore leaves the service only through
' that conversion, never as the raw exception.
Imports R_Common
Imports R_BackEnd
Imports BPT00400Back

Public Class BPT00400Service
    Implements IBPT00400Service

    Public Sub Svc_R_Delete(poEntity As BPT00400DTO) Implements IBPT00400Service.Svc_R_Delete
        ' The collector receives the exception caught below and is handed to the conversion call
        ' after the Try, so a delete failure is reported there rather than escaping from inside
        ' the Catch.
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim ex As Exception

        Try
            Call loObj.R_Delete(poEntity)
        Catch ex
            lcerr.Add(ex)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BPT00400DTO) As BPT00400DTO Implements IBPT00400Service.Svc_R_GetRecord
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        ' Starts as Nothing and is assigned only when R_GetRecord returns, so a failed fetch never
        ' hands back a half-built record; the Return is reached only if the conversion call does
        ' not throw.
        Dim lrResult As BPT00400DTO = Nothing
        Dim ex As Exception

        Try
            lrResult = loObj.R_GetRecord(poEntity)
        Catch ex
            lcerr.Add(ex)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return lrResult
    End Function

    ''' <summary>
    ''' The CRUD mode is passed through untouched, so whether this save adds or edits is decided
    ''' entirely by BPT00400CLS.R_Save.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BPT00400DTO, poCRUDMode As R_Common.eCRUDMode) As BPT00400DTO Implements IBPT00400Service.Svc_R_Save
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim lcResult As BPT00400DTO = Nothing
        Dim loEx As Exception

        Try
            lcResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcResult
    End Function

    ''' <summary>
    ''' Returns nothing, so the client learns of a rejected approval only through the converted
    ''' exception.
    ''' </summary>
    Public Sub doApproveProcess(poParam As BPT00400DTO) Implements IBPT00400Service.doApproveProcess
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim loEx As Exception

        Try
            Call loObj.doApproveProcess(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Same shape as the approve path: no result, and any failure is reported only through the
    ''' collector.
    ''' </summary>
    Public Sub doRejectProcess(poParam As BPT00400DTO) Implements IBPT00400Service.doRejectProcess
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim loEx As Exception

        Try
            Call loObj.doRejectProcess(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Takes a bare string key rather than a DTO and returns the DTO that BPT00400CLS fills for it.
    ''' </summary>
    Public Function getDefaultTermCondition(poParam As String) As BPT00400DTO Implements IBPT00400Service.getDefaultTermCondition
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim loResult As BPT00400DTO = Nothing
        Dim loEx As Exception

        Try
            loResult = loObj.getDefaultTermCondition(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getReferenceNo(poParam As BPT00400DTO) As BPT00400DTO Implements IBPT00400Service.getReferenceNo
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim lcResult As BPT00400DTO = Nothing
        Dim loEx As Exception

        Try
            lcResult = loObj.getReferenceNo(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcResult
    End Function

    Public Function getEnableApproveReject(poParam As String) As Boolean Implements IBPT00400Service.getEnableApproveReject
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        ' Defaults to False, so if the check throws and the conversion call does not, the caller
        ' sees approve and reject as disabled.
        Dim llResult As Boolean
        Dim loEx As Exception

        Try
            llResult = loObj.getEnableApproveReject(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return llResult
    End Function

    ''' <summary>
    ''' Redraft and submit below follow the same collect-then-convert pattern as approve and reject.
    ''' </summary>
    Public Sub doRedraftProcess(poParam As BPT00400DTO) Implements IBPT00400Service.doRedraftProcess
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim loEx As Exception

        Try
            Call loObj.doRedraftProcess(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(poParam As BPT00400DTO) Implements IBPT00400Service.doSubmitProcess
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        Dim loEx As Exception

        Try
            Call loObj.doSubmitProcess(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function checkEditFromTenantApps(poParam As BPT00400DTO) As Boolean Implements IBPT00400Service.checkEditFromTenantApps
        Dim lcerr As New R_Exception
        Dim loObj As New BPT00400CLS
        ' Like the approve/reject check, this stays False unless checkEditFromTenantApps returns
        ' True.
        Dim llResult As Boolean
        Dim loEx As Exception

        Try
            llResult = loObj.checkEditFromTenantApps(poParam)

        Catch loEx
            lcerr.Add(loEx)
        End Try

        lcerr.ConvertAndThrowToServiceExceptionIfErrors()

        Return llResult
    End Function

End Class
