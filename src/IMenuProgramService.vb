' WCF contract for SAM01100 menu-program records: it inherits the base contract for that DTO and
' adds two save operations.
Imports System.ServiceModel
Imports R_Common
Imports SAM01100Back
Imports R_BackEnd

<ServiceContract()>
Public Interface IMenuProgramService
    Inherits R_IServicebase(Of SAM01100MenuProgramDTO)

    ''' <summary>
    ''' Both save operations take the whole DTO and return nothing, so an R_ServiceExceptions fault
    ''' is the client's only sign of failure.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub saveButtonAccess(poParam As SAM01100MenuProgramDTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub saveGeneralAccess(poparam As SAM01100MenuProgramDTO)

End Interface
