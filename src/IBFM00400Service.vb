' Record contract for BFM00400DTO, extended by getDefaultVAExpiredTime, which maps a string to an
' Integer.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00400Back

<ServiceContract()>
Public Interface IBFM00400Service
    Inherits R_IServicebase(Of BFM00400DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultVAExpiredTime(pcProperty As String) As Integer

End Interface
