' Declares a WCF streaming contract with one Message-returning operation and one typed operation.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports GSM01000Back

<ServiceContract()>
Public Interface IGSM01010StreamingService

    <OperationContract(Action:="getDataGridTransNum", ReplyAction:="getDataGridTransNum")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDataGridTransNum() As Message

    ''' <summary>
    ''' Having List(Of GSM01010DocNumGridDTO) in a signature puts that type into the contract's
    ''' published metadata, so clients generating proxies receive it.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub Dummy(ByVal poPar As List(Of GSM01010DocNumGridDTO))

End Interface
