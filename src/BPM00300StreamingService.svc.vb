' Streams BPM00300 lists to clients: a transaction list filtered by company, and a property combo
' filtered by company and user. Both methods read their filters from the streaming context and
' call a fresh BPM00300CLS. They chunk the returned list by CHUNK_SIZE into byte arrays and wrap
' them in a Message named after the operation.
Imports System.ServiceModel
Imports R_Common
Imports BPM00300Back
Public Class BPM00300StreamingService
	Implements IBPM00300StreamingService
	Public Function GetTransactionList() As Channels.Message Implements IBPM00300StreamingService.GetTransactionList
		Dim loEx As New R_Exception()
		Dim loCls As New BPM00300CLS()
		Dim llcntData As List(Of Byte())
		Dim loResult As ServiceModel.Channels.Message = Nothing
		Try
			Dim loData As List(Of BPM00300Common.BPM00300StreamDTO)
			' The company ID is passed straight to the backend as a string rather than inside a
			' DTO.
			loData = loCls.GetTransactionList(CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID")))

			' A Nothing list leaves loResult as Nothing, which is then returned in place of a
			' message.
			If loData IsNot Nothing Then
				llcntData = R_Utility.R_GetChunkData(loData, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
				loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "GetTransactionList")
			End If

		Catch ex As Exception
			loEx.Add(ex)
		End Try
		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

	Public Function GetCmbProperty() As Channels.Message Implements IBPM00300StreamingService.GetCmbProperty
		Dim loEx As New R_Exception()
		Dim loCls As New BPM00300CLS()
		Dim llcntData As List(Of Byte())
		Dim loResult As ServiceModel.Channels.Message = Nothing
		Dim larrEntity As New BPM00300DTO
		Try

			' The property combo is filtered by company and user, so the client's context has to
			' carry both keys.
			larrEntity.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
			larrEntity.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

			Dim loData As List(Of BPM00300Common.BPM00300StreamDTO) = loCls.GetCmbProperty(larrEntity)

			If loData IsNot Nothing Then
				llcntData = R_Utility.R_GetChunkData(loData, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
				loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "GetCmbProperty")
			End If

		Catch ex As Exception
			loEx.Add(ex)
		End Try
		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
	End Function

End Class
