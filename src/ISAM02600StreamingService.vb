Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

<ServiceContract()>
Public Interface ISAM02600StreamingService

    ''' <summary>
    ''' The action GetData is also used by ISAM02700StreamingService, so the action alone does not
    ''' identify this contract.
    ''' </summary>
    <OperationContract(Action:="GetData", ReplyAction:="GetData")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetData() As Message

End Interface
