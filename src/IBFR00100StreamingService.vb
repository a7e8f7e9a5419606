' Streaming contract with three parameterless operations that reply with raw WCF messages, each
' under an action equal to its lower-case method name.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFR00100Back
Imports GSM02700Back

<ServiceContract()>
Public Interface IBFR00100StreamingService

    <OperationContract(Action:="getProperty", ReplyAction:="getProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getFacilityList", ReplyAction:="getFacilityList")>
    Function getFacilityList() As Message

    ''' <summary>
    ''' Like the two list operations, printProcess replies with a raw Message rather than a typed
    ''' value, and it declares the same fault.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="printProcess", ReplyAction:="printProcess")>
    Function printProcess() As Message

End Interface
