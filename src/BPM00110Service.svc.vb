' Wraps BPM00110CLS as a service offering record delete, fetch and save, plus a user lookup. Every
' method builds a new backend object and calls the matching backend method inside Try. Any
' exception is gathered in an R_Exception, and ConvertAndThrowToServiceExceptionIfErrors is called
' before the method returns.
Imports R_Common
Imports System.ServiceModel
Imports BPM00500Back
Public Class BPM00110Service
	Implements IBPM00110Service
	Public Sub Svc_R_Delete(ByVal poEntity As BPM00110DTO) Implements IBPM00110Service.Svc_R_Delete
		Dim loEx As New R_Exception
		Dim loCls As New BPM00110CLS
		Try
			loCls.R_Delete(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
	End Sub

	Public Function Svc_R_GetRecord(ByVal poEntity As BPM00110DTO) As BPM00110DTO Implements IBPM00110Service.Svc_R_GetRecord
		Dim loEx As New R_Exception
		Dim loCls As New BPM00110CLS
		Dim loResult As BPM00110DTO = Nothing
		Try
			loResult = loCls.R_GetRecord(poEntity)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		' If the backend threw, loResult is still Nothing here; it is returned only when the
		' conversion call above did not throw.
		Return loResult
	End Function

	Public Function Svc_R_Save(ByVal poEntity As BPM00110DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00110DTO Implements IBPM00110Service.Svc_R_Save
		Dim loEx As New R_Exception
		Dim loCls As New BPM00110CLS
		Dim loResult As BPM00110DTO = Nothing
		Try
			loResult = loCls.R_Save(poEntity, poCRUDMode)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

       ''' <summary>
       ''' Uses the same capture-then-convert pattern as the CRUD methods; the returned DTO comes
       ''' from the backend's getUserDetailById.
       ''' </summary>
       Public Function getUserDetailById(ByVal poParam As BPM00110DTO) As BPM00110DTO Implements IBPM00110Service.getUserDetailById
		Dim loEx As New R_Exception
		Dim loCls As New BPM00110CLS
           Dim loResult As BPM00110DTO = Nothing
		Try
			loResult = loCls.getUserDetailById(poParam)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

           loEx.ConvertAndThrowToServiceExceptionIfErrors()
           Return loResult
	End Function

End Class
