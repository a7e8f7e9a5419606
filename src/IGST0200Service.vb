Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Its entity type GST0200DTO is taken from the SAM01400Back namespace.
''' </summary>
<ServiceContract()>
Public Interface IGST0200Service
    Inherits R_IServicebase(Of SAM01400Back.GST0200DTO)

End Interface
