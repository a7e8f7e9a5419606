' Record contract for BFM00100DTO with three extra operations, each taking one string and
' returning an Integer.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00100Back

<ServiceContract()>
Public Interface IBFM00100Service
    Inherits R_IServicebase(Of BFM00100DTO)

    ''' <summary>
    ''' WCF names message elements after parameters, so renaming poParam or cPropertyCode breaks
    ''' existing clients.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultLastBookTimeTerritory(poParam As String) As Integer

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function checkMaxChooseSlotTime(cPropertyCode As String) As Integer

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function checkMaxBookingEachTenant(cPropertyCode As String) As Integer

End Interface
