' Pairs a typed WCF contract built on R_IServicebase(Of GSM01030ParamDTO) with a streaming
' contract whose getTransParam returns a raw Message.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports GSM01000Back

<ServiceContract()>
Public Interface IGSM01030Service
    Inherits R_IServicebase(Of GSM01030ParamDTO)

    ''' <summary>
    ''' The List(Of GSM01030CmbDTO) parameter brings that type into the contract's metadata for
    ''' clients.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub dummy1(ByVal poPar As List(Of GSM01030CmbDTO))

End Interface

<ServiceContract()>
Public Interface IGSM01030StreamingService

    <OperationContract(Action:="getTransParam", ReplyAction:="getTransParam")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTransParam() As Message

End Interface
