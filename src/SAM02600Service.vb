' Serves SAM02600DTO records by handing get, save and delete to a new SAM02600Cls on every call.
' Each method catches any exception from that call into an R_Exception. It calls
' ConvertAndThrowToServiceExceptionIfErrors only after the Try block, so the failure goes to that
' call rather than propagating straight out of the Cls method.
Imports R_Common
Imports R_BackEnd

Imports SAM02600Back
Imports System.ServiceModel

Public Class SAM02600Service
    Implements ISAM02600Service

    Public Function Svc_R_GetRecord(poEntity As SAM02600DTO) As SAM02600DTO Implements ISAM02600Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As SAM02600DTO
        Dim loCls As New SAM02600Cls()

        ' lo_Result starts as Nothing, so a failed R_GetRecord leaves no partial value to return.
        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function Svc_R_Save(poEntity As SAM02600DTO, poCRUDMode As R_Common.eCRUDMode) As SAM02600DTO Implements ISAM02600Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim lo_Result As SAM02600DTO
        Dim loCls As New SAM02600Cls()

        lo_Result = Nothing

        Try
            ' poCRUDMode is forwarded as received, so whether the save adds or edits is decided
            ' inside R_Save.
            lo_Result = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Sub Svc_R_Delete(ByVal poEntity As SAM02600DTO) Implements ISAM02600Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New SAM02600Cls()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        ' Delete has no result, so this check is the only way a failure from R_Delete reaches the
        ' caller.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
