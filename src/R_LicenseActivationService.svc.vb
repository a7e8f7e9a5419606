' Checks product activation and license status. Each call hands the caller's
' R_LicenseActivationDTO to a new R_LicenseActivationBack and returns its
' R_LicenseActivationResult. Any exception is collected and rethrown as a service exception after
' the Try block.
#Region "Imports"
Imports R_Common
#End Region

Public Class R_LicenseActivationService
    Implements R_Common.IR_LicenseActivationService

    Public Function Svc_R_CheckActivation(poParameter As R_Common.R_LicenseActivationDTO) As R_Common.R_LicenseActivationResult Implements R_Common.IR_LicenseActivationService.Svc_R_CheckActivation
        Dim loEx As New R_Exception
        Dim loRtn As R_LicenseActivationResult = Nothing
        Dim loLisAct As R_BackEnd.R_LicenseActivationBack

        Try
            ' The back-end object is created inside the Try. A failure in its constructor is
            ' therefore collected into loEx as well.
            loLisAct = New R_BackEnd.R_LicenseActivationBack()
            loRtn = loLisAct.fCheckActivation(poParameter)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' This wrapper is the same as Svc_R_CheckActivation, except that it calls fCheckLicense.
    ''' </summary>
    Public Function Svc_R_CheckLicense(poParameter As R_Common.R_LicenseActivationDTO) As R_Common.R_LicenseActivationResult Implements R_Common.IR_LicenseActivationService.Svc_R_CheckLicense
        Dim loEx As New R_Exception
        Dim loRtn As R_LicenseActivationResult = Nothing
        Dim loLisAct As R_BackEnd.R_LicenseActivationBack

        Try
            loLisAct = New R_BackEnd.R_LicenseActivationBack()
            loRtn = loLisAct.fCheckLicense(poParameter)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class
