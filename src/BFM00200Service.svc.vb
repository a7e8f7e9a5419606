' Wraps BFM00200CLS as a service for single-record get, save and delete, plus an icon existence
' check, passing each argument through unchanged. Every operation builds its own back-end object
' and collects any exception in an R_Exception. That exception becomes a service exception after
' the Try block, so callers see either the result or a fault.
Imports R_Common
Imports BFM00200Back
Imports System.ServiceModel
Imports BFM00200Common

Public Class BFM00200Service
    Implements IBFM00200Service

    Public Function getIconExist(poParam As String) As Boolean Implements IBFM00200Service.getIconExist
        Dim loException As New R_Exception
        Dim loObj As New BFM00200Back.BFM00200CLS()
        ' In Visual Basic, Nothing assigned to a Boolean means False. The back end's answer
        ' replaces that value on every call that does not throw.
        Dim llRtn As Boolean = Nothing

        Try
            llRtn = loObj.getIconExist(poParam)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return llRtn
    End Function

    ''' <summary>
    ''' This returns no value, so the caller learns the delete succeeded only because no fault came
    ''' back.
    ''' </summary>
    Public Sub Svc_R_Delete(poEntity As BFM00200DTO) Implements IBFM00200Service.Svc_R_Delete
        Dim loException As New R_Exception
        Dim loObj As New BFM00200CLS()

        Try
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00200DTO) As BFM00200DTO Implements IBFM00200Service.Svc_R_GetRecord
        Dim loException As New R_Exception
        Dim loObj As New BFM00200CLS
        Dim loRtn As BFM00200DTO = Nothing

        Try
            loRtn = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' The CRUD mode is passed on as given, and the caller receives the back end's returned DTO
    ''' rather than poEntity.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFM00200DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00200DTO Implements IBFM00200Service.Svc_R_Save
        Dim loException As New R_Exception
        Dim loObj As New BFM00200CLS()
        Dim loRtn As BFM00200DTO = Nothing

        Try
            loRtn = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class
