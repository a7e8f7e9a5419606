' Streaming contract with three parameterless operations, GetCmbProperty, getReport and
' getFacilityList. Each returns a raw WCF message under an action equal to its name.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFR00200Back

<ServiceContract()>
Public Interface IBFR00200StreamingService
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    ''' <summary>
    ''' Clients must copy the mixed casing of these action strings exactly, because WCF compares
    ''' them character for character.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getReport", ReplyAction:="getReport")>
    Function getReport() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getFacilityList", ReplyAction:="getFacilityList")>
    Function getFacilityList() As Message
End Interface
