' Serves delete, fetch and save for BFM00400DTO records, plus a lookup of a property's default
' expiry time. Each method creates its own BFM00400CLS, calls it inside a Try, collects any
' exception in an R_Exception and then calls ConvertAndThrowToServiceExceptionIfErrors before
' returning. Nothing is shared between the calls.
Imports R_Common
Imports BFM00400Back

Public Class BFM00400Service
    Implements IBFM00400Service
    Public Sub Svc_R_Delete(poEntity As BFM00400DTO) Implements IBFM00400Service.Svc_R_Delete
        Dim loCls As New BFM00400CLS
        Dim loEx As New R_Exception

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00400DTO) As BFM00400DTO Implements IBFM00400Service.Svc_R_GetRecord
        Dim loCls As New BFM00400CLS
        Dim loEx As New R_Exception
        Dim loResult As BFM00400DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As BFM00400DTO, poCRUDMode As eCRUDMode) As BFM00400DTO Implements IBFM00400Service.Svc_R_Save
        Dim loCls As New BFM00400CLS
        Dim loEx As New R_Exception
        Dim loResult As BFM00400DTO = Nothing
        Try
            ' The CRUD mode is handed to R_Save unchanged.
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult

    End Function

    Public Function getDefaultVAExpiredTime(pcProperty As String) As Integer Implements IBFM00400Service.getDefaultVAExpiredTime
        Dim loEx As New R_Exception
        Dim loCls As New BFM00400CLS

        ' The function name is used as the return variable, and assigning Nothing to an Integer
        ' sets it to 0.
        getDefaultVAExpiredTime = Nothing

        Try
            ' pcProperty goes straight to the back end as the key of the lookup.
            getDefaultVAExpiredTime = loCls.getDefaultVAExpiredTime(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        ' If the lookup threw, the value returned here is still the 0 set above.
        Return getDefaultVAExpiredTime
    End Function


End Class
