Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The contract is R_IServicebase over GSI00400DTO, with nothing added here.
''' </summary>
<ServiceContract()>
Public Interface IGSI00400Service
    Inherits R_IServicebase(Of GSI00400Back.GSI00400DTO)

End Interface
