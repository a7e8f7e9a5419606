Imports R_Common
Imports R_BackEnd

Imports BFT00100Back
Imports GSM02700Back
Imports System.ServiceModel

''' <summary>
''' Booking detail contract: the record read, a default booking number, fee and VAT defaults,
''' cancel, confirm payment, reschedule, and a property configuration read.
''' </summary>
<ServiceContract()>
Public Interface IBFT00103Service
    Inherits R_IServicebase(Of BFT00103DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultBookingNo(pcProperty As BFT00103DTO) As String

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultFeeVATAmount(poParam As BFT00103DTO) As BFT00103DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doCancelBookingProcess(poParam As BFT00103DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doConfirmPaymentProcess(poParam As BFT00103DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRescheduleBookingProcess(poParam As BFT00103DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetPropertyConfigJokul(poParam As String) As BFT00103DTO

End Interface

''' <summary>
''' Most calls here go to BFT00103Cls; only getDefaultBookingNo is served by BFT00100Cls.
''' </summary>
Public Class BFT00103Service
    Implements IBFT00103Service

    Public Function Svc_R_GetRecord(poEntity As BFT00103DTO) As BFT00103DTO Implements IBFT00103Service.R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFT00103DTO
        Dim loCls As New BFT00103Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function getDefaultBookingNo(pcProperty As BFT00103DTO) As String Implements IBFT00103Service.getDefaultBookingNo
        Dim loEx As New R_Exception
        Dim lo_Result As String
        ' This method uses BFT00100Cls, which receives the BFT00103DTO unchanged and returns
        ' the number as a string.
        Dim loCls As New BFT00100Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.getDefaultBookingNo(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function getDefaultFeeVATAmount(poParam As BFT00103DTO) As BFT00103DTO Implements IBFT00103Service.getDefaultFeeVATAmount
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103Cls
        ' The new DTO is replaced by Nothing at once. A failed call throws before that Nothing
        ' could be returned.
        Dim liResult As New BFT00103DTO

        liResult = Nothing

        Try
            liResult = loCls.getDefaultFeeVATAmount(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return liResult
    End Function

    ''' <summary>
    ''' Cancel, confirm payment and reschedule return nothing. The caller learns of success only
    ''' by the absence of a fault, since each call waits for its reply.
    ''' </summary>
    Public Sub doCancelBookingProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doCancelBookingProcess
        Dim loEx As New R_Exception

        Dim loCls As New BFT00103Cls()

        Try
            loCls.doCancelBookingProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Sub doConfirmPaymentProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doConfirmPaymentProcess
        Dim loEx As New R_Exception

        Dim loCls As New BFT00103Cls()

        Try
            loCls.doConfirmPaymentProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Sub doRescheduleBookingProcess(poParam As BFT00103DTO) Implements IBFT00103Service.doRescheduleBookingProcess
        Dim loEx As New R_Exception

        Dim loCls As New BFT00103Cls()

        Try
            loCls.doRescheduleBookingProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Published as GetPropertyConfigJokul, but it calls GetPropertyConfig on the back end,
    ''' passing the string as given.
    ''' </summary>
    Public Function GetPropertyConfigJokul(poParam As String) As BFT00103DTO Implements IBFT00103Service.GetPropertyConfigJokul
        Dim loEx As New R_Exception
        Dim lo_Result As BFT00103DTO
        Dim loCls As New BFT00103Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.GetPropertyConfig(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

End Class
