' Exposes delete, single-record read and save for GSM03000DTO entities. Each method forwards the
' call to a new GSM03000CLS instance and hands back its result unchanged. Any exception is caught
' into an R_Exception and rethrown afterwards as a service exception.
Imports GSM03000Back
Imports GSM03000Common
Imports R_Common
Imports R_BackEnd

Public Class GSM03000Service
    Implements IGSM03000Service

    Public Sub Svc_R_Delete(poEntity As GSM03000Back.GSM03000DTO) Implements IGSM03000Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loClass As New GSM03000CLS

        Try
            loClass.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As GSM03000Back.GSM03000DTO) As GSM03000Back.GSM03000DTO Implements IGSM03000Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loClass As New GSM03000CLS
        ' loResult starts as Nothing, so it has a defined value even if R_GetRecord throws before
        ' assigning it.
        Dim loResult As GSM03000DTO = Nothing

        Try
            loResult = loClass.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As GSM03000Back.GSM03000DTO, poCRUDMode As R_Common.eCRUDMode) As GSM03000Back.GSM03000DTO Implements IGSM03000Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loClass As New GSM03000CLS
        Dim loResult As GSM03000DTO = Nothing

        Try
            ' poCRUDMode is passed through untouched, so R_Save alone decides how the entity is
            ' stored for that mode.
            loResult = loClass.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
