' WCF contract for GST0220 data: it inherits the base contract for GST0220DTO and adds two
' parameterless list operations that can fault with R_ServiceExceptions.
Imports System.ServiceModel
Imports R_Common
Imports SAM01400Back
Imports R_BackEnd

<ServiceContract()>
Public Interface IGST0220Service
    Inherits R_IServicebase(Of GST0220DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function svcGetUserExceptionList() As List(Of GST0220DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function svcGetUserList() As List(Of GST0220UserDTO)

End Interface
