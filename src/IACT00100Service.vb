' Defines two ACT00100 contracts. One is a record contract built on R_IServicebase with one extra
' lookup. The other is a streaming contract of four parameterless operations that return raw
' messages, bound to ACT00100StreamingService.
Imports R_Common
Imports R_BackEnd

Imports ACT00100Back
Imports System.ServiceModel

''' <summary>
''' Record contract for ACT00100. Its extra operation returns an ACT00100DTO for a property code
''' string.
''' </summary>
<ServiceContract()>
Public Interface IACT00100Service
    Inherits R_IServicebase(Of ACT00100DTO)

    ''' <summary>
    ''' With no explicit Action, WCF derives this operation's action from the contract and method
    ''' names, unlike the streaming operations below.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getPriceFromSystemParam(pcProperty As String) As ACT00100DTO

End Interface

<ServiceContract()>
Public Interface IACT00100StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbTenant", ReplyAction:="GetCmbTenant")>
    Function GetCmbTenant() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbReplacementCardNo", ReplyAction:="GetCmbReplacementCardNo")>
    Function GetCmbReplacementCardNo() As Channels.Message

    ''' <summary>
    ''' Its lower-case initial differs from its three siblings, and clients must send the action
    ''' string exactly as written.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    Function getCmbPaymentType() As Channels.Message

End Interface

Partial Public Class ACT00100StreamingService : Implements IACT00100StreamingService
End Class
