' Meets the IOSR00200Service contract without doing work: Svc_R_Delete returns at once, and
' Svc_R_GetRecord and Svc_R_Save return Nothing whatever they receive.
Imports R_Common
Imports OSR00200Common
Imports OSR00200Back
Imports R_BackEnd

Public Class OSR00200Service :
                             Implements IOSR00200Service

    Public Sub Svc_R_Delete(ByVal poEntity As OSR00200DTO) Implements IOSR00200Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As OSR00200DTO) As OSR00200DTO Implements IOSR00200Service.Svc_R_GetRecord
        Return Nothing
    End Function

    Public Function Svc_R_Save(ByVal poEntity As OSR00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As OSR00200DTO Implements IOSR00200Service.Svc_R_Save
        Return Nothing
    End Function

End Class
