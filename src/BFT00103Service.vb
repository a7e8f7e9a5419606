' Exposes booking operations on BFT00103DTO as service methods. Each method creates a fresh
' BFT00103CLS and forwards its argument unchanged, so calls share no state. Every method uses the
' same pattern: any exception is added to a local R_Exception, and
' ConvertAndThrowToServiceExceptionIfErrors runs after the Try block. A result is therefore handed
' back only once that call has returned. The class is Partial and implements IBFT00103Service.
Imports R_BackEnd
Imports R_Common
Imports BFT00100Back
Partial Public Class BFT00103Service
    Implements IBFT00103Service

    Public Function getDefaultBookingNo(pcProperty As BFT00103DTO) As String Implements IBFT00103Service.getDefaultBookingNo
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS
        ' Starts as an empty string, so the declared return value is assigned even if the lookup
        ' throws.
        Dim lcResult As String = ""

        Try
            lcResult = loCls.getDefaultBookingNo(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        ' Called outside the Try, so any exception it raises is not caught and added back into
        ' loEx.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcResult
    End Function

    Public Sub Svc_R_Delete(poEntity As BFT00103DTO) Implements IBFT00103Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFT00103DTO) As BFT00103DTO Implements IBFT00103Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS
        ' Nothing is what the caller receives if R_GetRecord fails and the conversion below does
        ' not throw.
        Dim loResult As BFT00103DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function


    ''' <summary>
    ''' poCRUDMode is forwarded as is to R_Save; this layer does not branch on it.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFT00103DTO, poCRUDMode As R_Common.eCRUDMode) As BFT00103DTO Implements IBFT00103Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS
        Dim loResult As BFT00103DTO = Nothing

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getDefaultFeeVATAmount(poParam As BFT00103DTO) As BFT00103DTO Implements IBFT00103Service.getDefaultFeeVATAmount
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00100Back.BFT00103CLS()
        ' Assigning to the function name sets the implicit return value. With no Return statement,
        ' whatever it holds at End Function is returned, which is Nothing if the call failed.
        getDefaultFeeVATAmount = Nothing
        Try
            getDefaultFeeVATAmount = loCls.getDefaultFeeVATAmount(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Function

    ''' <summary>
    ''' The cancel, confirm-payment and reschedule processes return nothing, so the only outcome the
    ''' caller sees is whether the error conversion throws.
    ''' </summary>
    Public Sub doCancelBookingProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doCancelBookingProcess
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00100Back.BFT00103CLS()
        Try
            loCls.doCancelBookingProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doConfirmPaymentProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doConfirmPaymentProcess
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00100Back.BFT00103CLS()
        Try
            loCls.doConfirmPaymentProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doRescheduleBookingProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doRescheduleBookingProcess
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00100Back.BFT00103CLS()
        Try
            loCls.doRescheduleBookingProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function GetPropertyConfigJokul(poParam As String) As BFT00100Back.BFT00103DTO Implements IBFT00103Service.GetPropertyConfigJokul
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00100Back.BFT00103CLS()
        ' Begins as a new empty DTO rather than Nothing. If the lookup fails and the conversion
        ' does not throw, the caller receives a blank object instead of Nothing.
        Dim loResult As New BFT00100Back.BFT00103DTO
        Try
            ' poParam is a plain string, not a DTO, and is handed unchanged to the CLS lookup.
            loResult = loCls.GetPropertyConfigJokul(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function



End Class
