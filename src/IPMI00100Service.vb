' WCF contract for PMI00100DTO: it inherits the base contract and adds one lookup that takes a
' storage id string and returns a filled DTO.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PMI00100Back

<ServiceContract()>
Public Interface IPMI00100Service
    Inherits R_IServicebase(Of PMI00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetImageFromStorage(pcStorageId As String) As PMI00100DTO

End Interface
