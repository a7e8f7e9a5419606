' Exposes get-record and save operations for PAM00103DTO entities, each delegated to a new
' PAM00103CLS instance. Back-end exceptions are held in an R_Exception and surfaced only through
' ConvertAndThrowToServiceExceptionIfErrors once the try block ends.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00100Common
Imports PAM00100Back

Public Class PAM00103Service
    Implements IPAM00103Service

    Public Sub Svc_R_Delete(poEntity As PAM00103DTO) Implements IPAM00103Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00103DTO) As PAM00103DTO Implements IPAM00103Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00103DTO = Nothing
        Dim loGetData As New PAM00103CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

    ''' <summary>
    ''' eCRUDMode is used unqualified through the R_Common import; it is the same type that other
    ''' services write as R_Common.eCRUDMode.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As PAM00103DTO, poCRUDMode As eCRUDMode) As PAM00103DTO Implements IPAM00103Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00103DTO = Nothing
        Dim loSaveData As New PAM00103CLS

        Try
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

End Class
