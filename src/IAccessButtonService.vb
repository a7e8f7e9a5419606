' Contract with two operations: getProgramList answers with a raw WCF message, and Dummy takes a
' List(Of ProgramDTO) and returns nothing.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports AccessButtonBack
Imports R_Common

<ServiceContract()>
Public Interface IAccessButtonService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getProgramList", ReplyAction:="getProgramList")>
    Function getProgramList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Sub Dummy(poPar As List(Of ProgramDTO))

End Interface
