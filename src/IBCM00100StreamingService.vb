' Declares two parameterless BCM00100 streaming operations that answer with raw WCF messages, and
' binds them to BCM00100StreamingService.
Imports R_Common
Imports R_BackEnd

Imports BCM00100Back
Imports System.ServiceModel

<ServiceContract()>
Public Interface IBCM00100StreamingService
    ''' <summary>
    ''' Both actions here start lower-case, so clients must send getCmbProperty, not GetCmbProperty.
    ''' </summary>
    <OperationContract(Action:="getCmbProperty", ReplyAction:="getCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbProperty() As Channels.Message

    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbPaymentType() As Channels.Message

End Interface

Partial Public Class BCM00100StreamingService : Implements IBCM00100StreamingService
End Class
