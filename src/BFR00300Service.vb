' Implements the CRUD service contract with empty bodies: delete does nothing, and both functions
' return Nothing because no value is ever assigned.
Imports R_Common
Imports BFR00300Back

Public Class BFR00300Service
    Implements IBFR00300Service
    Public Sub Svc_R_Delete(poEntity As BFR00300DTO) Implements IBFR00300Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFR00300DTO) As BFR00300DTO Implements IBFR00300Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As BFR00300DTO, poCRUDMode As eCRUDMode) As BFR00300DTO Implements IBFR00300Service.Svc_R_Save

    End Function
End Class
