' Exposes delete, get-record and save operations for PAM00101DTO entities. Each operation creates
' a fresh PAM00101CLS and forwards the entity to the matching R_ method. Exceptions are collected
' in an R_Exception and surface only through ConvertAndThrowToServiceExceptionIfErrors after the
' try block.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00100Common
Imports PAM00100Back

Public Class PAM00101Service
    Implements IPAM00101Service

    Public Sub Svc_R_Delete(poEntity As PAM00101DTO) Implements IPAM00101Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loDeleteData As New PAM00101CLS

        Try
            ' Delete has no return value, so the exception raised at the end of this method is the
            ' caller's only sign that the delete failed.
            loDeleteData.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00101DTO) As PAM00101DTO Implements IPAM00101Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00101DTO = Nothing
        Dim loGetData As New PAM00101CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function Svc_R_Save(poEntity As PAM00101DTO, poCRUDMode As R_Common.eCRUDMode) As PAM00101DTO Implements IPAM00101Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00101DTO = Nothing
        Dim loSaveData As New PAM00101CLS

        Try
            ' A new PAM00101CLS is created for every call, so no back-end instance is shared
            ' between a get, a save and a delete.
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

End Class
