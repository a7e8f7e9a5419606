' Service wrapper around BPM00300CLS. Delete, get and save each create a new backend object,
' forward the DTO and return whatever the backend produces. Exceptions are caught into an
' R_Exception and converted by ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports R_Common
Imports System.ServiceModel
Imports BPM00300Back
Public Class BPM00300Service
	Implements IBPM00300Service
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00300DTO) Implements IBPM00300Service.Svc_R_Delete
		Dim loEx As New R_Exception
		Dim loCls As New BPM00300CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00300DTO) As BPM00300DTO Implements IBPM00300Service.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00300CLS
		Dim loResult As BPM00300DTO = Nothing
		Try
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00300DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00300DTO Implements IBPM00300Service.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00300CLS
		Dim loResult As BPM00300DTO = Nothing
		Try
			' This single save entry point passes poCRUDMode through, so any mode-specific
			' behaviour lives in the backend.
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

End Class
