' Handles SAM02700DTO records by delegating R_GetRecord, R_Save and R_Delete to a SAM02700Cls
' created inside each method, so no state is shared between calls. Any exception from the
' delegated call is added to an R_Exception and handed to
' ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports R_Common
Imports R_BackEnd

Imports SAM02700Back
Imports System.ServiceModel

Public Class SAM02700Service
    Implements ISAM02700Service

    Public Function Svc_R_GetRecord(poEntity As SAM02700DTO) As SAM02700DTO Implements ISAM02700Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As SAM02700DTO
        Dim loCls As New SAM02700Cls()

        ' Starting at Nothing means the function has a defined return value even when R_GetRecord
        ' throws before assigning.
        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function Svc_R_Save(poEntity As SAM02700DTO, poCRUDMode As R_Common.eCRUDMode) As SAM02700DTO Implements ISAM02700Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim lo_Result As SAM02700DTO
        Dim loCls As New SAM02700Cls()

        lo_Result = Nothing

        Try
            ' The CRUD mode passes through untouched, leaving the choice between adding and
            ' editing to R_Save.
            lo_Result = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Sub Svc_R_Delete(ByVal poEntity As SAM02700DTO) Implements ISAM02700Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New SAM02700Cls()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        ' As a Sub, delete reports failure only through this check on loEx.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
