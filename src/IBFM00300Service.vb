' Record contract for BFM00300DTO. It adds a Decimal lookup keyed by a string, two Sub operations
' taking a BFM00300DTO, and an Integer check on a BFM00300DTO.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00300Back

<ServiceContract()>
Public Interface IBFM00300Service
    Inherits R_IServicebase(Of BFM00300DTO)

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getDefaultVATPercentage(pcProperty As String) As Decimal

    ''' <summary>
    ''' These Subs are not marked IsOneWay, so WCF still sends a reply; a client waits for
    ''' completion and can receive declared faults.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Sub doActiveProcess(poParam As BFM00300DTO)

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Sub doUpdateIconCode(poParam As BFM00300DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkRebookingFacility(pcProperty As BFM00300DTO) As Integer

End Interface
