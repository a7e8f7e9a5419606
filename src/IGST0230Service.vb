' Standalone WCF contract with one parameterless operation that returns nothing; a failure reaches
' the client only as an R_ServiceExceptions fault.
Imports System.ServiceModel
Imports R_Common
Imports SAM01400Back
Imports R_BackEnd

<ServiceContract()>
Public Interface IGST0230Service

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub sSetPasswordExpired()

End Interface
