' Exposes the BPT00300 record operations as service endpoints, mirroring the BPT00210 service but
' backed by BPT00300CLS and BPT00300DTO. Each member builds an R_Exception collector and a fresh
' backend object, and calls the matching backend method inside Try. Any exception is added to the
' collector, then passed on through ConvertAndThrowToServiceExceptionIfErrors once the Try block
' ends. No fields exist, so each request works with its own backend instance.
Imports R_Common
Imports R_BackEnd
Imports BPT00300Back

Public Class BPT00300Service
    Implements IBPT00300Service


#Region "Master Process"

    ''' <summary>
    ''' Deleting gives no result, so success means only that no exception was raised after the Try
    ''' block.
    ''' </summary>
    Public Sub Svc_R_Delete(ByVal poEntity As BPT00300DTO) Implements IBPT00300Service.Svc_R_Delete
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS
        Try
            loClass.R_Delete(poEntity)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        ' Called outside the Try so that its own throw propagates to the caller instead of
        ' re-entering the Catch.
        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub
    Public Function Svc_R_GetRecord(ByVal poEntity As BPT00300DTO) As BPT00300DTO Implements IBPT00300Service.Svc_R_GetRecord
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS
        ' Remains Nothing if R_GetRecord throws; the method returns it only when the conversion
        ' call below does not throw.
        Dim loResult As BPT00300DTO = Nothing

        Try
            loResult = loClass.R_GetRecord(poEntity)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult

    End Function
    ''' <summary>
    ''' The CRUD mode is passed straight through with the entity; this method never inspects it.
    ''' </summary>
    Public Function Svc_R_Save(ByVal poEntity As BPT00300DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPT00300DTO Implements IBPT00300Service.Svc_R_Save
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS
        Dim loResult As BPT00300DTO = Nothing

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
    ''' This Sub and the reject, redraft and submit Subs below only forward the DTO and return
    ''' nothing, so callers must reload the record to see its new state.
    ''' </summary>
    Public Sub doApproveProcess(ByVal poParam As BPT00300DTO) Implements IBPT00300Service.doApproveProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Try
            loClass.doApproveProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRejectProcess(ByVal poParam As BPT00300DTO) Implements IBPT00300Service.doRejectProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Try
            loClass.doRejectProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' The parameter is a bare string; whatever DTO the backend builds from it is returned as is.
    ''' </summary>
    Public Function getDefaultTermCondition(ByVal poParam As String) As BPT00300DTO Implements IBPT00300Service.getDefaultTermCondition
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Dim loResult As BPT00300DTO = Nothing

        Try
            loResult = loClass.getDefaultTermCondition(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' If the backend throws and conversion returns without throwing, Nothing is returned instead
    ''' of a DTO.
    ''' </summary>
    Public Function getReferenceNo(ByVal poParam As BPT00300DTO) As BPT00300DTO Implements IBPT00300Service.getReferenceNo
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Dim loResult As BPT00300DTO = Nothing

        Try
            loResult = loClass.getReferenceNo(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getEnableApproveReject(ByVal poParam As String) As Boolean Implements IBPT00300Service.getEnableApproveReject
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        ' Defaults to False, so a backend failure yields False unless the collected exception is
        ' thrown below.
        Dim loResult As Boolean

        Try
            loResult = loClass.getEnableApproveReject(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Sub doRedraftProcess(ByVal poParam As BPT00300DTO) Implements IBPT00300Service.doRedraftProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Try
            loClass.doRedraftProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Same forwarding pattern as doRedraftProcess; any failure surfaces only as the converted
    ''' exception.
    ''' </summary>
    Public Sub doSubmitProcess(ByVal poParam As BPT00300DTO) Implements IBPT00300Service.doSubmitProcess
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS

        Try
            loClass.doSubmitProcess(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        lcException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function checkEditFromTenantApps(ByVal poParam As BPT00300DTO) As Boolean Implements IBPT00300Service.checkEditFromTenantApps
        Dim lcException As New R_Exception
        Dim loClass As New BPT00300CLS
        ' Keeps its default of False when checkEditFromTenantApps throws.
        Dim loResult As Boolean
        Try
            loResult = loClass.checkEditFromTenantApps(poParam)
        Catch ex As Exception
            lcException.Add(ex)
        End Try

        ' Runs after the Try block so that an exception it raises reaches the caller, and the
        ' Boolean is returned only when it does not throw.
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region
End Class
