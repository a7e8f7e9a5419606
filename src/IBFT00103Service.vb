' Record contract for BFT00103DTO with six extra operations. Five take a BFT00103DTO and
' GetPropertyConfigJokul takes a string; three of them are Subs.
Imports R_Common
Imports R_BackEnd

Imports BFT00100Back
Imports GSM02700Back
Imports System.ServiceModel

<ServiceContract()>
Public Interface IBFT00103Service
    Inherits R_IServicebase(Of BFT00103DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultBookingNo(pcProperty As BFT00103DTO) As String

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultFeeVATAmount(poParam As BFT00103DTO) As BFT00103DTO

    ''' <summary>
    ''' The three do-operations return nothing but stay request-reply, so a client still waits and
    ''' can receive an R_ServiceExceptions fault.
    ''' </summary>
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
