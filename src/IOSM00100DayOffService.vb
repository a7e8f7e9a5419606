Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Inherits all operations, typed by OSM00100DayOffDTO from OSM00100Back.
''' </summary>
<ServiceContract()>
Public Interface IOSM00100DayOffService
    Inherits R_IServicebase(Of OSM00100Back.OSM00100DayOffDTO)

End Interface
