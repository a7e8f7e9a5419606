Imports R_Common
Imports R_BackEnd
Imports PAT00100Common
Imports PAT00100Common.DTO
Imports PAT00100Back

''' <summary>
''' Holds only the CRUD members that IPAT00100Service requires. The lists for this module are served
''' by PAT00100StreamingService.
''' </summary>
Public Class PAT00100Service
    Implements IPAT00100Service

#Region "CRUD"
    Public Sub Svc_R_Delete(poEntity As PAT00100DTO) Implements IPAT00100Service.R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAT00100DTO) As PAT00100DTO Implements IPAT00100Service.R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As PAT00100DTO, poCRUDMode As eCRUDMode) As PAT00100DTO Implements IPAT00100Service.R_Save

    End Function
#End Region

End Class
