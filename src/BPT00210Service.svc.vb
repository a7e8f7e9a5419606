' Exposes the BPT00210 record operations as service endpoints. Each call is forwarded to a new
' BPT00210CLS instance, and any failure becomes a service-level exception. Every member has the
' same shape: create an R_Exception collector and a backend object, call the matching backend
' method inside Try, and add any caught exception to the collector.
' ConvertAndThrowToServiceExceptionIfErrors is then called outside the Try. The class keeps no
' fields, so no state is shared between calls here.
Imports R_Common
Imports R_BackEnd
Imports BPT00210Back

Public Class BPT00210Service
    Implements IBPT00210Service


#Region "Master Process"

    ''' <summary>
    ''' Delete returns nothing, so the caller learns of a failure only through the exception raised
    ''' after the Try block.
    ''' </summary>
    Public Sub Svc_R_Delete(ByVal poEntity As BPT00210DTO) Implements IBPT00210Service.Svc_R_Delete
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Try
            loClass.R_Delete(poEntity)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        ' Placed after End Try so that an exception it throws leaves the method instead of being
        ' caught again by the handler above.
        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub
    Public Function Svc_R_GetRecord(ByVal poEntity As BPT00210DTO) As BPT00210DTO Implements IBPT00210Service.Svc_R_GetRecord
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        ' Starts as Nothing, so if R_GetRecord throws, no partial record is kept; the value is
        ' returned only when the conversion call below does not throw.
        Dim loResult As BPT00210DTO = Nothing

        Try
            loResult = loClass.R_GetRecord(poEntity)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult

    End Function
    ''' <summary>
    ''' poCRUDMode is forwarded unchanged with the entity, so any distinction between add and edit
    ''' is made by BPT00210CLS.R_Save, not in this method.
    ''' </summary>
    Public Function Svc_R_Save(ByVal poEntity As BPT00210DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPT00210DTO Implements IBPT00210Service.Svc_R_Save
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As BPT00210DTO = Nothing

        Try
            loResult = loClass.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region

#Region "Other Process"
    ''' <summary>
    ''' Approve, reject, redraft and submit are all Subs that only forward the DTO; none returns the
    ''' resulting record, so a caller needing the new state has to read it again, for example
    ''' through Svc_R_GetRecord.
    ''' </summary>
    Public Sub doApproveProcess(ByVal poParam As BPT00210DTO) Implements IBPT00210Service.doApproveProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Try
            loClass.doApproveProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRejectProcess(ByVal poParam As BPT00210DTO) Implements IBPT00210Service.doRejectProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Try
            loClass.doRejectProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Takes a plain string rather than a DTO and passes back the DTO the backend builds from it.
    ''' </summary>
    Public Function getDefaultTermCondition(ByVal poParam As String) As BPT00210DTO Implements IBPT00210Service.getDefaultTermCondition
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Dim loResult As BPT00210DTO = Nothing
        Try
            loResult = loClass.getDefaultTermCondition(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' If the backend throws and the conversion call below returns without throwing, the caller
    ''' receives Nothing rather than a DTO.
    ''' </summary>
    Public Function getReferenceNo(ByVal poParam As BPT00210DTO) As BPT00210DTO Implements IBPT00210Service.getReferenceNo
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Dim loResult As BPT00210DTO = Nothing

        Try
            loResult = loClass.getReferenceNo(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getEnableApproveReject(ByVal poParam As String) As Boolean Implements IBPT00210Service.getEnableApproveReject
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        ' An uninitialised Boolean is False, so a failed backend call leaves the answer False
        ' unless the collected exception is thrown below.
        Dim loResult As Boolean

        Try
            loResult = loClass.getEnableApproveReject(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Sub doRedraftProcess(ByVal poParam As BPT00210DTO) Implements IBPT00210Service.doRedraftProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Try
            loClass.doRedraftProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(ByVal poParam As BPT00210DTO) Implements IBPT00210Service.doSubmitProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS

        Try
            loClass.doSubmitProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Same pattern as getEnableApproveReject: when the backend throws, loResult keeps its default
    ''' of False.
    ''' </summary>
    Public Function checkEditFromTenantApps(ByVal poParam As BPT00210DTO) As Boolean Implements IBPT00210Service.checkEditFromTenantApps
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As Boolean
        Try
            loResult = loClass.checkEditFromTenantApps(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region
End Class
