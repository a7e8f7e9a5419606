' Service facade over BPM00202CLS. Each of delete, get and save creates its own backend instance
' and forwards the DTO; save also forwards the CRUD mode. Caught exceptions are held in an
' R_Exception and converted by ConvertAndThrowToServiceExceptionIfErrors before any result is
' returned.
Imports R_Common
Imports System.ServiceModel
Imports BPM00200Back
Public Class BPM00202Service
	Implements IBPM00202Service
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00202DTO) Implements IBPM00202Service.Svc_R_Delete
		Dim loEx As New R_Exception
		Dim loCls As New BPM00202CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00202DTO) As BPM00202DTO Implements IBPM00202Service.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00202CLS
		Dim loResult As BPM00202DTO = Nothing
		Try
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00202DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00202DTO Implements IBPM00202Service.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00202CLS
		Dim loResult As BPM00202DTO = Nothing
		Try
			' Only the backend's return value is sent back; if saving throws, the error is held in
			' loEx and loResult stays Nothing.
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

End Class
