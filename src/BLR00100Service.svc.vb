' Implements IBLR00100Service with three empty members, so delete does nothing, and get-record and
' save return Nothing for any input.
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports BLR00100Back
Imports R_Common
Imports R_BackEnd
Public Class BLR00100Service
    Implements IBLR00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As BLR00100DTO) Implements IBLR00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BLR00100DTO) As BLR00100DTO Implements IBLR00100Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(ByVal poEntity As BLR00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BLR00100DTO Implements IBLR00100Service.Svc_R_Save

    End Function

End Class
