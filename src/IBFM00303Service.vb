Imports R_Common
Imports R_BackEnd

Imports BFM00300Back
Imports System.ServiceModel
Imports GSM02700Back

''' <summary>
''' Record contract for BFM00303DTO, served by its own back-end class BFM00303CLS.
''' </summary>
<ServiceContract()>
Public Interface IBFM00303Service
    Inherits R_IServicebase(Of BFM00303DTO)

    ''' <summary>
    ''' A two-way Sub, since IsOneWay stays false, so failures reach the caller as
    ''' R_ServiceExceptions faults.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Sub doActiveProcess3(poParam As BFM00303DTO)

    ''' <summary>
    ''' Replies with a plain Integer rather than a DTO.
    ''' </summary>
    <OperationContract>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkHasTransaction(poParam As BFM00303DTO) As Integer

    ''' <summary>
    ''' The only operation here keyed by a string rather than a BFM00303DTO.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function defaultValueFreeFacility(cPropertyCode As String) As BFM00303DTO

End Interface
