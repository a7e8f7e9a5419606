Imports R_Common
Imports R_BackEnd
Imports SAM01400Back

''' <summary>
''' Exposes delete, fetch and save for GST0200DTO records by handing each request to a new
''' GST0200Cls instance, so no state is kept between calls. Each operation runs its back-end call
''' inside a Try, adds any exception to a local R_Exception, and calls
''' ConvertAndThrowToServiceExceptionIfErrors after the block so a failure reaches the caller
''' through that collector.
''' </summary>
Public Class GST0200Service
    Implements IGST0200Service

    Public Sub Svc_R_Delete(poEntity As SAM01400Back.GST0200DTO) Implements IGST0200Service.Svc_R_Delete
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0200Cls
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01400Back.GST0200DTO) As SAM01400Back.GST0200DTO Implements IGST0200Service.Svc_R_GetRecord
        Dim loResult As GST0200DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0200Cls
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As SAM01400Back.GST0200DTO, poCRUDMode As R_Common.eCRUDMode) As SAM01400Back.GST0200DTO Implements IGST0200Service.Svc_R_Save
        Dim loResult As GST0200DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0200Cls
            ' poCRUDMode is passed through unchanged, so GST0200Cls.R_Save decides how an add
            ' differs from an edit.
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
