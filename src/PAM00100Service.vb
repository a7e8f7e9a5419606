' Exposes get-record and save operations for PAM00100DTO entities by forwarding each call to a new
' PAM00100CLS instance. Any exception from the back end is caught and added to an R_Exception
' rather than escaping directly. ConvertAndThrowToServiceExceptionIfErrors, called after the try
' block, is then the single point where collected errors leave the service.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00100Common
Imports PAM00100Back

Public Class PAM00100Service
    Implements IPAM00100Service

    Public Sub Svc_R_Delete(poEntity As PAM00100DTO) Implements IPAM00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00100DTO) As PAM00100DTO Implements IPAM00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00100DTO = Nothing
        Dim loGetData As New PAM00100CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

    Public Function Svc_R_Save(poEntity As PAM00100DTO, poCRUDMode As R_Common.eCRUDMode) As PAM00100DTO Implements IPAM00100Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00100DTO = Nothing
        Dim loSaveData As New PAM00100CLS

        Try
            ' The CRUD mode is forwarded unchanged, so any branching between modes happens inside
            ' PAM00100CLS.R_Save, not in this wrapper.
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

End Class
