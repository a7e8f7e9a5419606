' WCF contract for PAM00200DTO: it inherits the base contract and adds two operations that each
' take the whole DTO and return nothing.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PAM00200Back

<ServiceContract()>
Public Interface IPAM00200Service
    Inherits R_IServicebase(Of PAM00200DTO)

    ''' <summary>
    ''' With no return value, a caller learns of a failed change only through an R_ServiceExceptions
    ''' fault.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doActiveInactiveQuota(poParam As PAM00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doAssignUnitType(poParam As PAM00200DTO)

End Interface
