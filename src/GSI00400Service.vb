' Exposes delete, single-record fetch and CRUD-mode save for GSI00400DTO entities through the
' IGSI00400Service contract.
Imports R_Common
Imports R_BackEnd
Imports GSI00400Back

Public Class GSI00400Service
    Implements IGSI00400Service

    Public Sub Svc_R_Delete(poEntity As GSI00400DTO) Implements IGSI00400Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As GSI00400DTO) As GSI00400DTO Implements IGSI00400Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As GSI00400DTO, poCRUDMode As eCRUDMode) As GSI00400DTO Implements IGSI00400Service.Svc_R_Save

    End Function

End Class
