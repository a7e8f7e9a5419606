' Streaming contract with two parameterless operations, GetCmbProperty and GetUnitList, each
' answering with a raw WCF message whose action equals its own name.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

<ServiceContract()>
Public Interface IBCM00200StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetUnitList", ReplyAction:="GetUnitList")>
    Function GetUnitList() As Message

End Interface
