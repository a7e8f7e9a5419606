' Forwards BLT00100 requests to a new BLT00100CLS: get-record, save with the given eCRUDMode, and
' two process actions each pass their DTO on unchanged. Each of these four gathers exceptions in
' an R_Exception and rethrows them as a service exception after the Try block. Svc_R_Delete has an
' empty body and does nothing.
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports BLT00100Back
Imports R_Common
Imports R_BackEnd
Public Class BLT00100Service
    Implements IBLT00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As BLT00100DTO) Implements IBLT00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BLT00100DTO) As BLT00100DTO Implements IBLT00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lobj As New BLT00100CLS
        Dim loResult As BLT00100DTO = Nothing

        Try
            ' loResult starts as Nothing and is set only if R_GetRecord returns, so a failing
            ' lookup throws instead of returning a value.
            loResult = lobj.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BLT00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BLT00100DTO Implements IBLT00100Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim lobj As New BLT00100CLS
        Dim loResult As BLT00100DTO = Nothing

        Try
            ' poCRUDMode is passed on unchanged, so the back end alone decides how the mode is
            ' applied.
            loResult = lobj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Sub doConfirmProcess(poParam As BLT00100DTO) Implements IBLT00100Service.doConfirmProcess
        Dim loEx As New R_Exception
        Dim lobj As New BLT00100CLS

        Try
            lobj.doConfirmProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' The Sub returns no value, so this call is the only way a failed confirm reaches the
        ' caller.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doMoveOutPermit(poParam As BLT00100DTO) Implements IBLT00100Service.doMoveOutPermit
        Dim loEx As New R_Exception
        Dim lobj As New BLT00100CLS

        Try
            lobj.doMoveOutPermit(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
