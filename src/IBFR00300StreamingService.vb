' Declares the same three operations and action strings as IBFR00200StreamingService, each
' parameterless and replying with a raw WCF message.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFR00300Back

<ServiceContract()>
Public Interface IBFR00300StreamingService
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    ''' <summary>
    ''' Actions only need to be unique within one contract, so reusing getReport here does not clash
    ''' with the other report contract.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getReport", ReplyAction:="getReport")>
    Function getReport() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getFacilityList", ReplyAction:="getFacilityList")>
    Function getFacilityList() As Message
End Interface
