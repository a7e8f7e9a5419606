' Exposes get-record and save operations for PAM00102DTO entities by forwarding each to a new
' PAM00102CLS. Any exception is added to an R_Exception and raised after the try block by
' ConvertAndThrowToServiceExceptionIfErrors.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00100Common
Imports PAM00100Back

Public Class PAM00102Service
    Implements IPAM00102Service

    Public Sub Svc_R_Delete(poEntity As PAM00102DTO) Implements IPAM00102Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00102DTO) As PAM00102DTO Implements IPAM00102Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00102DTO = Nothing
        Dim loGetData As New PAM00102CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

    Public Function Svc_R_Save(poEntity As PAM00102DTO, poCRUDMode As R_Common.eCRUDMode) As PAM00102DTO Implements IPAM00102Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00102DTO = Nothing
        Dim loSaveData As New PAM00102CLS

        Try
            ' A fresh PAM00102CLS is created per call, so no instance of the back-end class is
            ' shared between a get and a save.
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

End Class
