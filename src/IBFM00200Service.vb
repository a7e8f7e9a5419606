' Record contract for BFM00200DTO with one extra operation, getIconExist, which maps a string to a
' Boolean.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00200Back

<ServiceContract()>
Public Interface IBFM00200Service
    Inherits R_IServicebase(Of BFM00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getIconExist(poParam As String) As Boolean

End Interface
