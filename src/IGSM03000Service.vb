Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' No operations are declared here; all are inherited for GSM03000DTO.
''' </summary>
<ServiceContract()>
Public Interface IGSM03000Service
    Inherits R_IServicebase(Of GSM03000Back.GSM03000DTO)

End Interface
