' Exposes user-assignment operations as a service. Each method creates a fresh
' BPM00100UserAssignmentCLS, forwards the DTO to the matching backend method and returns its
' result, so no state is shared between calls. Backend exceptions are caught and passed to
' ConvertAndThrowToServiceExceptionIfErrors rather than escaping raw.
Imports R_Common
Imports System.ServiceModel
Imports BPM00100Back
Public Class BPM00100UAService
	Implements IBPM00100UAService
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00101DTO) Implements IBPM00100UAService.Svc_R_Delete
		' Collects any error from the backend call so it is reported in one place after the Try
		' block.
		Dim loEx As New R_Exception
		Dim loCls As New BPM00100UserAssignmentCLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00101DTO) As BPM00101DTO Implements IBPM00100UAService.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00100UserAssignmentCLS
		Dim loResult As BPM00101DTO = Nothing
		Try
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
           Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00101DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00101DTO Implements IBPM00100UAService.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00100UserAssignmentCLS
		Dim loResult As BPM00101DTO = Nothing
		Try
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
           Return loResult
	End Function

       ''' <summary>
       ''' Uses the same capture-then-convert wrapping as the CRUD methods. There is no return
       ''' value, so only errors reach the caller.
       ''' </summary>
       Public Sub activityApprovalLog(ByVal poParam As BPM00101DTO) Implements IBPM00100UAService.activityApprovalLog
           Dim loEx As New R_Exception
           Dim loCls As New BPM00100UserAssignmentCLS
           Try
               loCls.activityApprovalLog(poParam)
           Catch ex As Exception
               loEx.Add(ex)
           End Try

           loEx.ConvertAndThrowToServiceExceptionIfErrors()
       End Sub

End Class
