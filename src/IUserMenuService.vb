Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The entity UserMenuDTO comes from SAM01200Back; nothing is declared here.
''' </summary>
<ServiceContract()>
Public Interface IUserMenuService
    Inherits R_IServicebase(Of SAM01200Back.UserMenuDTO)

End Interface
