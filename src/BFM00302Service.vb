' Service for BFM00302 records that forwards delete, get-record and save calls to a new
' BFM00302CLS per call and returns the back end's result unchanged. Each method collects any
' exception into an R_Exception and runs ConvertAndThrowToServiceExceptionIfErrors after the Try
' block.
Imports R_Common
Imports BFM00300BACK
Imports BFM00300COMMON

Public Class BFM00302Service
    Implements IBFM00302Service

    Public Sub Svc_R_Delete(poEntity As BFM00302DTO) Implements IBFM00302Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New BFM00302CLS()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' loResult starts as Nothing and is assigned only if R_GetRecord returns normally.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As BFM00302DTO) As BFM00302DTO Implements IBFM00302Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New BFM00302CLS()
        Dim loResult As BFM00302DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' The CRUD mode is passed straight through; this method does not branch on it, so any
    ''' difference between modes is made by R_Save.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFM00302DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00302DTO Implements IBFM00302Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New BFM00302CLS()
        Dim loResult As BFM00302DTO = Nothing

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
