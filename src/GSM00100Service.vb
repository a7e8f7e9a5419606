Imports GSM00100Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Record-level read, save and delete of SMTP records, the delete check and the test mail. Each call
''' runs on a fresh GSM00100Cls.
''' </summary>
Public Class GSM00100Service
    Implements IGSM00100Service

    ''' <summary>
    ''' Errors from R_Delete are collected rather than rethrown, so every failure leaves through the
    ''' one call after the Try as a service fault.
    ''' </summary>
    Public Sub Svc_R_Delete(poEntity As GSM00100DTO) Implements IGSM00100Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loClass As New GSM00100Cls

        Try
            loClass.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' loResult starts as Nothing, and a failed R_GetRecord raises before the return, so that
    ''' Nothing never reaches the caller as if it were a record.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As GSM00100DTO) As GSM00100DTO Implements IGSM00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loClass As New GSM00100Cls
        Dim loResult As GSM00100DTO = Nothing

        Try
            loResult = loClass.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' poCRUDMode is passed through unchanged; this wrapper never inspects it.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As GSM00100DTO, poCRUDMode As eCRUDMode) As GSM00100DTO Implements IGSM00100Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loClass As New GSM00100Cls
        Dim loResult As GSM00100DTO = Nothing

        Try
            loResult = loClass.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' llResult defaults to False, but a failure raises before the return, so False comes back only
    ''' when CheckDelete itself returns it.
    ''' </summary>
    Public Function CheckDelete(poParam As GSM00100DTO) As Boolean Implements IGSM00100Service.CheckDelete
        Dim loEx As New R_Exception
        Dim loClass As New GSM00100Cls
        Dim llResult As Boolean

        Try
            llResult = loClass.CheckDelete(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return llResult
    End Function

    ''' <summary>
    ''' Nothing comes back on success; a send failure is seen only through the fault raised after
    ''' the Try.
    ''' </summary>
    Public Sub TestSendEmail(poParam As EmailDTO) Implements IGSM00100Service.TestSendEmail
        Dim loEx As New R_Exception
        Dim loClass As New GSM00100Cls

        Try
            loClass.TestSendEmail(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
