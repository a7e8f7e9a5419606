' Exposes the BPT00200 record and workflow operations as a plain service, forwarding each call
' unchanged to a new BPT00200CLS instance. Every method has the same shape: it creates an
' R_Exception and the back-end object, makes a single call inside Try and adds any exception to
' the R_Exception. It then calls ConvertAndThrowToServiceExceptionIfErrors before returning. The
' class keeps no fields, so each request works on its own back-end object, and nothing in this
' class enforces an order among the submit, approve, reject and redraft calls.
Imports BPT00200Back
Imports R_BackEnd
Imports R_Common

Public Class BPT00200Service
    Implements IBPT00200Service

    ''' <summary>
    ''' The Implements clause exposes this to clients as Svc_R_Delete, the name that
    ''' R_IServicebase declares.
    ''' </summary>
    Public Sub Svc_R_Delete(poEntity As BPT00200DTO) Implements IBPT00200Service.Svc_R_Delete
        ' Collects the back-end exception so it is reported after the Try rather than escaping
        ' from inside it.
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Try
            loBBData.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Placed outside the Try so that an exception raised here cannot be caught by the same
        ' Catch that recorded the error.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BPT00200DTO) As BPT00200DTO Implements IBPT00200Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        ' Remains Nothing if R_GetRecord throws, so it only carries a record when the back-end
        ' call finished normally.
        Dim loRtn As BPT00200DTO = Nothing

        Try
            loRtn = loBBData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' poCRUDMode is passed straight through; this layer never branches on the mode itself.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BPT00200DTO, poCRUDMode As R_Common.eCRUDMode) As BPT00200DTO Implements IBPT00200Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim loRtn As BPT00200DTO = Nothing

        Try
            loRtn = loBBData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Returns nothing, so success is signalled only by the absence of an exception; the same holds
    ''' for the reject, redraft and submit calls.
    ''' </summary>
    Public Sub doApproveProcess(poParam As BPT00200DTO) Implements IBPT00200Service.doApproveProcess
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Try
            loBBData.doApproveProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRejectProcess(poParam As BPT00200DTO) Implements IBPT00200Service.doRejectProcess
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Try
            loBBData.doRejectProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Takes a plain String rather than a DTO and hands it on unchanged.
    ''' </summary>
    Public Function getDefaultTermCondition(poParam As String) As BPT00200DTO Implements IBPT00200Service.getDefaultTermCondition
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim loRtn As BPT00200DTO = Nothing

        Try
            loRtn = loBBData.getDefaultTermCondition(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function getReferenceNo(poParam As BPT00200DTO) As BPT00200DTO Implements IBPT00200Service.getReferenceNo
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim loRtn As BPT00200DTO = Nothing

        Try
            loRtn = loBBData.getReferenceNo(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function getEnableApproveReject(poParam As String) As Boolean Implements IBPT00200Service.getEnableApproveReject
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        ' A Boolean starts as False and keeps that value if getEnableApproveReject throws before
        ' the assignment.
        Dim llRtn As Boolean

        Try
            llRtn = loBBData.getEnableApproveReject(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return llRtn
    End Function

    Public Sub doRedraftProcess(poParam As BPT00200DTO) Implements IBPT00200Service.doRedraftProcess
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Try
            loBBData.doRedraftProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(poParam As BPT00200DTO) Implements IBPT00200Service.doSubmitProcess
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Try
            loBBData.doSubmitProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Receives a whole DTO, unlike getEnableApproveReject, which takes a String, and forwards it
    ''' to the back end unchanged.
    ''' </summary>
    Public Function checkEditFromTenantApps(poParam As BPT00200DTO) As Boolean Implements IBPT00200Service.checkEditFromTenantApps
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS

        Dim llRtn As Boolean
        Try
            llRtn = loBBData.checkEditFromTenantApps(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return llRtn

    End Function

End Class
