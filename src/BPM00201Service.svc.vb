' Service layer over BPM00201CLS. Delete, get and save each instantiate the backend per call,
' delegate the DTO and return the backend's result. Any exception is added to a local R_Exception
' and surfaced through ConvertAndThrowToServiceExceptionIfErrors once the Try block ends.
Imports R_Common
Imports System.ServiceModel
Imports BPM00200Back
Public Class BPM00201Service
	Implements IBPM00201Service
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00201DTO) Implements IBPM00201Service.Svc_R_Delete
		Dim loEx As New R_Exception
		Dim loCls As New BPM00201CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00201DTO) As BPM00201DTO Implements IBPM00201Service.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00201CLS
		Dim loResult As BPM00201DTO = Nothing
		Try
			' The backend returns the record; on an exception the error is kept in loEx and
			' loResult remains Nothing.
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00201DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00201DTO Implements IBPM00201Service.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00201CLS
		Dim loResult As BPM00201DTO = Nothing
		Try
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

End Class
