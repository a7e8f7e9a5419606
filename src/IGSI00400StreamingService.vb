' A single-operation WCF streaming contract: getEmailList takes no parameters, returns a raw
' Message, and faults with R_ServiceExceptions.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common


<ServiceContract()>
Public Interface IGSI00400StreamingService

    <OperationContract(Action:="getEmailList", ReplyAction:="getEmailList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEmailList() As Message

End Interface
