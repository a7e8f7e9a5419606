' Streaming contract with two parameterless operations, GetCmbProperty and GetCmbPaymentGateway.
' Each replies with a raw WCF message whose action equals the method name, and each declares
' R_ServiceExceptions as its fault type.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports GSM02700Back
Imports GSM02700Common
Imports BFM00100Back
Imports BFM00100Common

<ServiceContract()>
Public Interface IBFM00100StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbPaymentGateway", ReplyAction:="GetCmbPaymentGateway")>
    Function GetCmbPaymentGateway() As Message


End Interface
