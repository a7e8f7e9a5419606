' Declares two parameterless ACM00100 streaming operations that answer with raw WCF messages, and
' binds them to ACM00100StreamingService.
Imports R_Common
Imports R_BackEnd

Imports ACM00100Back
Imports System.ServiceModel

<ServiceContract()>
Public Interface IACM00100StreamingService
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    ''' <summary>
    ''' WCF matches action strings exactly, so callers must send this lower-case spelling.
    ''' </summary>
    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbPaymentType() As Channels.Message


End Interface


Partial Public Class ACM00100StreamingService : Implements IACM00100StreamingService
End Class
