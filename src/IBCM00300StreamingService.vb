' Streaming contract with three parameterless operations whose raw WCF replies carry actions equal
' to their lower-case method names.
Imports R_Common
Imports R_BackEnd

Imports BCM00300Back
Imports System.ServiceModel
Imports System.ServiceModel.Channels

<ServiceContract()>
Public Interface IBCM00300StreamingService
    <OperationContract(Action:="getCmbProperty", ReplyAction:="getCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbProperty() As Message

    <OperationContract(Action:="getCmbCardType", ReplyAction:="getCmbCardType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbCardType() As Message

    ''' <summary>
    ''' Each operation declares R_ServiceExceptions as a fault contract, so that type can reach
    ''' clients as a typed SOAP fault.
    ''' </summary>
    <OperationContract(Action:="getCardList", ReplyAction:="getCardList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCardList() As Message

End Interface
