' WCF contract for OSM00102DTO: it inherits the base contract and adds a call that takes a company
' id and returns a DateTime.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports OSM00100Back

<ServiceContract()>
Public Interface IOSM00102Service
    Inherits R_IServicebase(Of OSM00102DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDateTimeServer(pcCompId As String) As DateTime

End Interface
