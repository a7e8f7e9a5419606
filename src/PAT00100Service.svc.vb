Imports R_Common
Imports R_BackEnd
Imports PAT00100Common
Imports PAT00100Common.DTO
Imports PAT00100Back

''' <summary>
''' The CRUD members of IPAT00100Service are in PAT00100Service.vb. The lists for this module are served
''' by PAT00100StreamingService.
''' </summary>
Partial Public Class PAT00100Service
    Implements IPAT00100Service

#Region "CRUD"
#End Region

End Class
