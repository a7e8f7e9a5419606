' WCF contract for PAT00100DTO: it inherits the base contract and adds six operations. Some only
' update records and return nothing, while the others return a string, a Boolean or a filled DTO.
' All of them can report errors as R_ServiceExceptions faults.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PAT00100Back

<ServiceContract()>
Public Interface IPAT00100Service
    Inherits R_IServicebase(Of PAT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doUpdateRFID(poParam As PAT00100DTO)

    ''' <summary>
    ''' The attributes here are in the reverse order from the operations around them; attribute
    ''' order has no effect on the contract.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getTermConditionParking(poParam As String) As String

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getTotalParkingFee(poParam As PAT00100DTO) As PAT00100DTO

    ''' <summary>
    ''' The Boolean result comes back as a plain value, so a failure has to come back as a fault,
    ''' not as False.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getFreeParking(poParam As PAT00100DTO) As Boolean

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getNoofVehicle(poParam As PAT00100DTO) As PAT00100DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doReplacementPoliceNo(poParam As PAT00100DTO)

End Interface
