Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

<ServiceContract()>
Public Interface ISAM01500StreamingService

    ''' <summary>
    ''' Same getLockingList action as ISAM01300StreamingService; only the bound contract tells the
    ''' two apart.
    ''' </summary>
    <OperationContract(Action:="getLockingList", ReplyAction:="getLockingList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLockingList() As Message

End Interface
