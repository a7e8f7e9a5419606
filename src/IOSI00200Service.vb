' WCF contract for OSI00200DTO: it inherits the base contract and adds a lookup that takes a
' storage id string and returns a filled DTO.
Imports System.ServiceModel
Imports R_Common
Imports OSI00200Back
Imports R_BackEnd


<ServiceContract()>
Public Interface IOSI00200Service
    Inherits R_IServicebase(Of OSI00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetImageFromStorage(pcStorageId As String) As OSI00200DTO

End Interface
