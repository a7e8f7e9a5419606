' Service facade for BPM00200CLS records. Delete, get and save each construct a new backend object
' and forward the DTO; save also forwards the CRUD mode unchanged. Exceptions are captured in an
' R_Exception and converted through ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports R_Common
Imports System.ServiceModel
Imports BPM00200Back
Public Class BPM00200Service
	Implements IBPM00200Service
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00200DTO) Implements IBPM00200Service.Svc_R_Delete
		Dim loEx As New R_Exception
		Dim loCls As New BPM00200CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00200DTO) As BPM00200DTO Implements IBPM00200Service.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00200CLS
		Dim loResult As BPM00200DTO = Nothing
		Try
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00200DTO Implements IBPM00200Service.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00200CLS
		Dim loResult As BPM00200DTO = Nothing
		Try
			' The CRUD mode is passed through untouched, so which save path runs is decided in the
			' backend.
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

End Class
