''' <summary>
''' Implements the delete, get-record and save members of IBPI00100Service for
''' BPI00100Back.BPI00100DTO; none of them runs any statement, so both functions return Nothing.
''' </summary>
Public Class BPI00100Service
    Implements IBPI00100Service

    Public Sub Svc_R_Delete(poEntity As BPI00100Back.BPI00100DTO) Implements IBPI00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As BPI00100Back.BPI00100DTO) As BPI00100Back.BPI00100DTO Implements IBPI00100Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As BPI00100Back.BPI00100DTO, poCRUDMode As R_Common.eCRUDMode) As BPI00100Back.BPI00100DTO Implements IBPI00100Service.Svc_R_Save

    End Function
End Class
