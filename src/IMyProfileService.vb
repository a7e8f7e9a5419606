' WCF contract for MyProfileDTO: it inherits the base contract and adds one lookup that takes a
' user id string and returns a SliceDTO.
Imports System.ServiceModel
Imports R_Common
Imports MyProfileBack
Imports R_BackEnd

<ServiceContract()>
Public Interface IMyProfileService
    Inherits R_IServicebase(Of MyProfileDTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetImage(pcUserId As String) As SliceDTO

End Interface
