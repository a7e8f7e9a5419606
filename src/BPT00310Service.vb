' Exposes the BPT00310 record operations as a WCF service: get, save and delete, the approve,
' reject, redraft and submit actions, and a few lookups. Every method follows one shape. It
' creates a fresh BPT00310CLS and passes its argument straight through. Any exception is caught
' into an R_Exception, and after the Try the collected errors are converted into a service
' exception before returning. No state is kept between calls, so call order is left to the
' business class and the client.
Imports BPT00310Back
Imports BPT00310Common
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel

Public Class BPT00310Service
    Implements IBPT00310Service

    Public Sub Svc_R_Delete(ByVal poEntity As BPT00310DTO) Implements IBPT00310Service.Svc_R_Delete
        ' Errors are collected rather than thrown directly, so the conversion call below can
        ' report them as a service exception.
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Throws only when the delete recorded an error; a successful delete simply returns.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BPT00310DTO) As BPT00310DTO Implements IBPT00310Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()
        ' Starts as Nothing; because the conversion below throws on error, this default is
        ' returned only if R_GetRecord itself returned Nothing.
        Dim loReturn As BPT00310DTO = Nothing

        Try
            loReturn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BPT00310DTO, ByVal poCRUDMode As eCRUDMode) As BPT00310DTO Implements IBPT00310Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()
        Dim loReturn As BPT00310DTO = Nothing

        Try
            ' The CRUD mode is passed through unchanged, so the business class decides how to save
            ' from it.
            loReturn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Sub doApproveProcess(ByVal poParam As BPT00310DTO) Implements IBPT00310Service.doApproveProcess
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()

        Try
            ' The approval outcome is reported only through exceptions; the Sub returns nothing to
            ' the caller.
            loCls.doApproveProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRejectProcess(ByVal poParam As BPT00310DTO) Implements IBPT00310Service.doRejectProcess
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()

        Try
            loCls.doRejectProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Takes a plain string rather than a DTO; how it is used is up to
    ''' BPT00310CLS.getDefaultTermCondition.
    ''' </summary>
    Public Function getDefaultTermCondition(ByVal poParam As String) As BPT00310DTO Implements IBPT00310Service.getDefaultTermCondition
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS
        Dim loReturn As BPT00310DTO = Nothing

        loCls = New BPT00310CLS()
        Try
            loReturn = loCls.getDefaultTermCondition(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function getReferenceNo(ByVal poParam As BPT00310DTO) As BPT00310DTO Implements IBPT00310Service.getReferenceNo
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS
        Dim loReturn As BPT00310DTO = Nothing

        loCls = New BPT00310CLS()
        Try
            loReturn = loCls.getReferenceNo(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function getEnableApproveReject(ByVal poParam As String) As Boolean Implements IBPT00310Service.getEnableApproveReject
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS
        ' Defaults to False, but on failure the conversion below throws before this value can be
        ' returned.
        Dim lbResult As Boolean

        loCls = New BPT00310CLS()
        Try
            lbResult = loCls.getEnableApproveReject(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lbResult
    End Function

    Public Sub doRedraftProcess(ByVal poParam As BPT00310DTO) Implements IBPT00310Service.doRedraftProcess
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()
        Try
            loCls.doRedraftProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(ByVal poParam As BPT00310DTO) Implements IBPT00310Service.doSubmitProcess
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS

        loCls = New BPT00310CLS()
        Try
            ' Submit, like approve, reject and redraft, signals failure only through the service
            ' exception raised below.
            loCls.doSubmitProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function checkEditFromTenantApps(ByVal poParam As BPT00310DTO) As Boolean Implements IBPT00310Service.checkEditFromTenantApps
        Dim loEx As New R_Exception
        Dim loCls As BPT00310CLS
        Dim llRtn As Boolean

        loCls = New BPT00310CLS()
        Try
            ' Uses the same pass-through shape as getEnableApproveReject and returns the business
            ' class's Boolean unchanged.
            llRtn = loCls.checkEditFromTenantApps(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return llRtn
    End Function

End Class
