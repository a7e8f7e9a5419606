' Wraps BPM00100CLS record operations for the service contract. Each method creates a fresh
' BPM00100CLS, forwards its arguments unchanged, and routes any exception through an R_Exception
' that is converted and thrown after the Try block.
Imports R_BackEnd

Public Class BPM00100Service
	Implements IBPM00100Service

	''' <summary>
	''' pcAction is passed through as it is, and BPM00100CLS.ActiveInactive decides which values it
	''' accepts.
	''' </summary>
	Function ActiveInactive(poParam As BPM00100Back.BPM00100DTO, pcAction As String) As Object Implements IBPM00100Service.ActiveInactive
		Dim lcls As New R_Common.R_Exception
		Dim loCls As New BPM00100Back.BPM00100CLS
		Try
			loCls.ActiveInactive(poParam, pcAction)

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()
	End Function

	Sub Svc_R_Delete(poEntity As BPM00100Back.BPM00100DTO) Implements IBPM00100Service.Svc_R_Delete
		Dim lcls As New R_Common.R_Exception
		Dim loCls As New BPM00100Back.BPM00100CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Function Svc_R_GetRecord(poEntity As BPM00100Back.BPM00100DTO) As BPM00100Back.BPM00100DTO Implements IBPM00100Service.Svc_R_GetRecord
		Dim lcls As New R_Common.R_Exception
		Dim loCls As New BPM00100Back.BPM00100CLS
		' Initialized to Nothing so the variable has a defined value on the path where R_GetRecord
		' throws.
		Dim loResponse As BPM00100Back.BPM00100DTO = Nothing
		Try
			loResponse = loCls.R_GetRecord(poEntity)

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return loResponse
	End Function

	''' <summary>
	''' poCRUDMode is forwarded with the entity so that R_Save acts on the mode the client chose,
	''' and the entity R_Save returns goes back to the caller.
	''' </summary>
	Function Svc_R_Save(poEntity As BPM00100Back.BPM00100DTO, poCRUDMode As R_Common.eCRUDMode) As BPM00100Back.BPM00100DTO Implements IBPM00100Service.Svc_R_Save
		Dim lcls As New R_Common.R_Exception
		Dim loCls As New BPM00100Back.BPM00100CLS
		Dim loResponse As BPM00100Back.BPM00100DTO = Nothing
		Try
			loResponse = loCls.R_Save(poEntity, poCRUDMode)

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return loResponse
	End Function
End Class
