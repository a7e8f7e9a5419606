' Implements the CRUD service contract with empty bodies: delete does nothing, and both functions
' return Nothing because no value is ever assigned.
Imports R_Common
Imports BFR00200Back

Public Class BFR00200Service
    Implements IBFR00200Service
    Public Sub Svc_R_Delete(poEntity As BFR00200DTO) Implements IBFR00200Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFR00200DTO) As BFR00200DTO Implements IBFR00200Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As BFR00200DTO, poCRUDMode As eCRUDMode) As BFR00200DTO Implements IBFR00200Service.Svc_R_Save

    End Function
End Class
