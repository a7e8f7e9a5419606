' Exposes delete, get-record and save operations for PAM00202DTO entities. Each operation creates
' a fresh PAM00202CLS and forwards the entity to the matching R_ method. Exceptions are collected
' in an R_Exception and raised through ConvertAndThrowToServiceExceptionIfErrors only after the
' try block.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00200Back
Imports PAM00200Common

Public Class PAM00202Service
    Implements IPAM00202Service

    Public Sub Svc_R_Delete(poEntity As PAM00202DTO) Implements IPAM00202Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loDeleteData As New PAM00202CLS

        Try
            ' Delete has no return value, so the exception raised after the try block is the
            ' caller's only signal that the delete failed.
            loDeleteData.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00202DTO) As PAM00202DTO Implements IPAM00202Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00202DTO = Nothing
        Dim loGetData As New PAM00202CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function Svc_R_Save(poEntity As PAM00202DTO, poCRUDMode As eCRUDMode) As PAM00202DTO Implements IPAM00202Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00202DTO = Nothing
        Dim loSaveData As New PAM00202CLS

        Try
            ' The CRUD mode is passed through unchanged; any difference between modes is handled
            ' inside PAM00202CLS.R_Save, not in this wrapper.
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
