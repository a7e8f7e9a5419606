' Serves four streaming lookups for BPI00200. Each method takes its inputs by key from the
' streaming context, passes them to BPI00200CLS in a BPI00200DTO, and turns the returned
' BPI00200StreamDTO list into byte chunks of R_BackGlobalVar.CHUNK_SIZE. The chunks are wrapped in
' a Message named after the method. Exceptions from any step are gathered in an R_Exception and
' handed to ConvertAndThrowToServiceExceptionIfErrors after the Try block, and a Nothing list
' leaves the returned message as Nothing.
Imports R_BackEnd
Imports R_Common

Public Class BPI00200StreamingService
	Implements IBPI00200StreamingService

	Public Function GenerateInquiry() As System.ServiceModel.Channels.Message Implements IBPI00200StreamingService.GenerateInquiry
		Dim lcls As New R_Exception
		Dim lcls_00200 As New BPI00200Back.BPI00200CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00200Back.BPI00200DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00200Common.BPI00200StreamDTO)
		Try

			' CFILTER_BY and CFILTER_VALUE are passed through as plain strings, and how the pair
			' is applied is left to BPI00200CLS.GenerateInquiry.
			With lParam
				.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
				.CFILTER_BY = CStr(R_Utility.R_GetStreamingContext("CFILTER_BY"))
				.CFILTER_VALUE = CStr(R_Utility.R_GetStreamingContext("CFILTER_VALUE"))
				.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
			End With

			llResult = lcls_00200.GenerateInquiry(lParam)

			' Without this check a Nothing result would reach the chunking call; with it, the
			' method returns Nothing instead.
			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00200Common.BPI00200StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00200StreamingService.GenerateInquiry))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		' This runs after the Try so that the exception it raises leaves the method instead of
		' being caught by the Catch above.
		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Filters by company and user, the same two keys that BPI00100StreamingService.GetCmbProperty
	''' reads.
	''' </summary>
	Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBPI00200StreamingService.GetCmbProperty
		Dim lcls As New R_Exception
		Dim lcls_00200 As New BPI00200Back.BPI00200CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00200Back.BPI00200DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00200Common.BPI00200StreamDTO)
		Try

			With lParam
				.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
				.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
			End With

			llResult = lcls_00200.GetCmbProperty(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00200Common.BPI00200StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00200StreamingService.GetCmbProperty))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Needs only the property id from the context.
	''' </summary>
	Public Function GetCmbTransactionType() As System.ServiceModel.Channels.Message Implements IBPI00200StreamingService.GetCmbTransactionType
		Dim lcls As New R_Exception
		Dim lcls_00200 As New BPI00200Back.BPI00200CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00200Back.BPI00200DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00200Common.BPI00200StreamDTO)
		Try

			With lParam
				.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
			End With

			llResult = lcls_00200.GetCmbTransactionType(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00200Common.BPI00200StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00200StreamingService.GetCmbTransactionType))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Sets its single field directly instead of through a With block; otherwise the flow is the
	''' same as the other lookups.
	''' </summary>
	Public Function getTenantList() As System.ServiceModel.Channels.Message Implements IBPI00200StreamingService.getTenantList
		Dim lcls As New R_Exception
		Dim lcls_00200 As New BPI00200Back.BPI00200CLS

		Dim llDataStream As New List(Of Byte())
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00200Common.BPI00200StreamDTO)
		Dim lParam As New BPI00200Back.BPI00200DTO

		Try
			lParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

			llResult = lcls_00200.getTenantList(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00200Common.BPI00200StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				' NameOf writes the lower-case method name, getTenantList, into the message.
				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00200StreamingService.getTenantList))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function
End Class
