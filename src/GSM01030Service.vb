Imports GSM01000Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Record-level read, save and delete of transaction parameters. Each call runs on a fresh
''' GSM01030Cls.
''' </summary>
Public Class GSM01030Service
    Implements IGSM01030Service

    ''' <summary>
    ''' A delete failure is collected and raised after the Try as a service fault, so no exception
    ''' escapes from inside the Try.
    ''' </summary>
    Public Sub Svc_R_Delete(poEntity As GSM01030ParamDTO) Implements IGSM01030Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loClass As New GSM01030Cls

        Try
            loClass.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' loResult stays Nothing on failure, but the throw after the Try stops that Nothing from being
    ''' returned.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As GSM01030ParamDTO) As GSM01030ParamDTO Implements IGSM01030Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loClass As New GSM01030Cls
        Dim loResult As GSM01030ParamDTO = Nothing

        Try
            loResult = loClass.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' poCRUDMode goes to GSM01030Cls unchanged, and the saved record it returns is passed back to
    ''' the caller as is.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As GSM01030ParamDTO, poCRUDMode As eCRUDMode) As GSM01030ParamDTO Implements IGSM01030Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loClass As New GSM01030Cls
        Dim loResult As GSM01030ParamDTO = Nothing

        Try
            loResult = loClass.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Sub dummy1(poPar As List(Of GSM01030CmbDTO)) Implements IGSM01030Service.dummy1

    End Sub

End Class
