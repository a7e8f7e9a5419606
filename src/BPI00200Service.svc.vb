' Implements the IBPI00200Service record contract of delete, get-record and save for BPI00200DTO
' entities, with save also taking a CRUD mode.
Imports R_BackEnd

Public Class BPI00200Service
	Implements IBPI00200Service

	Public Sub Svc_R_Delete(poEntity As BPI00200Back.BPI00200DTO) Implements IBPI00200Service.Svc_R_Delete

	End Sub

	Public Function Svc_R_GetRecord(poEntity As BPI00200Back.BPI00200DTO) As BPI00200Back.BPI00200DTO Implements IBPI00200Service.Svc_R_GetRecord

	End Function

	Public Function Svc_R_Save(poEntity As BPI00200Back.BPI00200DTO, poCRUDMode As R_Common.eCRUDMode) As BPI00200Back.BPI00200DTO Implements IBPI00200Service.Svc_R_Save

	End Function
End Class
