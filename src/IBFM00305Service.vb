Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00300Back

<ServiceContract()>
Public Interface IBFM00305Service
    Inherits R_IServicebase(Of BFM00305DTO)

    ''' <summary>
    ''' Returns a plain Boolean decided by BFM00305CLS for the given record.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function cekEnabledAddEdit(poEntity As BFM00305DTO) As Boolean

End Interface
