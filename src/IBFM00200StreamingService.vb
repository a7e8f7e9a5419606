' Streaming contract with a single parameterless operation, getIconList, which replies with a raw
' WCF message under the action getIconList.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports GSM02700Back
Imports GSM02700Common
Imports BFM00200Back
Imports BFM00200Common

<ServiceContract()>
Public Interface IBFM00200StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getIconList", ReplyAction:="getIconList")>
    Function getIconList() As Message

End Interface
