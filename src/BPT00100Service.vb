' Implements the BPT00100 service contract by forwarding each call to a fresh BPT00100CLS, which
' does the actual work. Each method wraps that single forwarded call in a Try. Any exception it
' throws is collected in an R_Exception and raised as a service exception after the block. The
' back-end object is created before the Try. Calls share no state, so any required order, such as
' submit before approve, is not enforced here.
Option Strict On
Option Explicit On

Imports R_Common
Imports BPT00100Common
Imports BPT00100Back

Public Class BPT00100Service
    Implements IBPT00100Service

    ''' <summary>
    ''' Passes the DTO through unchanged and returns nothing. A caller learns of failure only from
    ''' the rethrown service exception.
    ''' </summary>
    Public Sub doApproveProcess(poParam As BPT00100DTO) Implements IBPT00100Service.doApproveProcess
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loCls.doApproveProcess(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRejectProcess(poParam As BPT00100DTO) Implements IBPT00100Service.doRejectProcess
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loCls.doRejectProcess(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function getDefaultTermCondition(poParam As String) As BPT00100DTO Implements IBPT00100Service.getDefaultTermCondition
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()
        ' Starts as Nothing so it is defined on every path. If the back-end call fails, the
        ' rethrow below stops this default from being returned.
        Dim loResult As BPT00100DTO = Nothing

        Try
            loResult = loCls.getDefaultTermCondition(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
    Public Sub Svc_R_Delete(poEntity As BPT00100DTO) Implements IBPT00100Service.Svc_R_Delete
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Returns whatever the back end gives. If that is Nothing, Nothing reaches the client without
    ''' an error.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As BPT00100DTO) As BPT00100DTO Implements IBPT00100Service.Svc_R_GetRecord
        Dim loRtn As BPT00100DTO = Nothing
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loRtn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try
        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' poCRUDMode is forwarded untouched, so the back end chooses how to save. The client receives
    ''' the DTO that the back end returns, not poEntity.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BPT00100DTO, poCRUDMode As R_Common.eCRUDMode) As BPT00100DTO Implements IBPT00100Service.Svc_R_Save
        Dim loRtn As BPT00100DTO = Nothing
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loRtn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try
        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function
    Public Function getReferenceNo(poParam As BPT00100DTO) As BPT00100DTO Implements IBPT00100Service.getReferenceNo
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()
        Dim loResult As BPT00100DTO = Nothing

        Try
            loResult = loCls.getReferenceNo(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getEnableApproveReject(poParam As String) As Boolean Implements IBPT00100Service.getEnableApproveReject
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()
        ' Defaults to False. A failing back-end call is rethrown before the Return, so a False
        ' result reaching the client comes from the back end.
        Dim llRtn As Boolean

        Try
            llRtn = loCls.getEnableApproveReject(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()

        Return llRtn
    End Function

    Public Sub doRedraftProcess(poParam As BPT00100DTO) Implements IBPT00100Service.doRedraftProcess
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loCls.doRedraftProcess(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(poParam As BPT00100DTO) Implements IBPT00100Service.doSubmitProcess
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()

        Try
            loCls.doSubmitProcess(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Like getEnableApproveReject, this returns a Boolean decided entirely by the back end. Errors
    ''' surface as a service exception rather than as False.
    ''' </summary>
    Public Function checkEditFromTenantApps(poParam As BPT00100DTO) As Boolean Implements IBPT00100Service.checkEditFromTenantApps
        Dim lcerror As New R_Exception
        Dim loCls As New BPT00100CLS()
        Dim llRtn As Boolean

        Try
            llRtn = loCls.checkEditFromTenantApps(poParam)
        Catch ex As Exception
            lcerror.Add(ex)
        End Try

        lcerror.ConvertAndThrowToServiceExceptionIfErrors()

        Return llRtn
    End Function
End Class
