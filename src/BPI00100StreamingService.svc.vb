' Serves three streaming inquiries over a message-based service contract. Each method reads its
' filter values by key from the streaming context rather than from arguments, fills a BPI00100DTO,
' and asks BPI00100CLS for a list of BPI00100StreamDTO rows. That list is then split into byte
' chunks of R_BackGlobalVar.CHUNK_SIZE and written into a Message named after the method. Every
' method collects any exception into an R_Exception and hands it to
' ConvertAndThrowToServiceExceptionIfErrors after the Try block. When the back end returns no
' list, the method returns Nothing as the message.
Imports R_BackEnd
Imports R_Common

Public Class BPI00100StreamingService
	Implements IBPI00100StreamingService

	Public Function GenerateInquiry() As System.ServiceModel.Channels.Message Implements IBPI00100StreamingService.GenerateInquiry
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPI00100Back.BPI00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00100Back.BPI00100DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00100Common.BPI00100StreamDTO)
		Try

			' Each key read here must match the name the caller put into the streaming context.
			' The L-prefixed flags go through CBool and the rest through CStr, so a value that
			' cannot be converted throws and lands in the Catch below.
			With lParam
				.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
				.LALL_EFORM = CBool(R_Utility.R_GetStreamingContext("LALL_EFORM"))
				.CTRANSACTION_CODE = CStr(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"))
				.CPERIOD_FROM = CStr(R_Utility.R_GetStreamingContext("CPERIOD_FROM"))
				.CPERIOD_TO = CStr(R_Utility.R_GetStreamingContext("CPERIOD_TO"))
				.LDRAFT = CBool(R_Utility.R_GetStreamingContext("LDRAFT"))
				.LOPEN = CBool(R_Utility.R_GetStreamingContext("LOPEN"))
				.LINPROGRESS = CBool(R_Utility.R_GetStreamingContext("LINPROGRESS"))
				.LAPPROVED = CBool(R_Utility.R_GetStreamingContext("LAPPROVED"))
				.LCLOSED = CBool(R_Utility.R_GetStreamingContext("LCLOSED"))
				.LREJECTED = CBool(R_Utility.R_GetStreamingContext("LREJECTED"))
				.LCANCELLED = CBool(R_Utility.R_GetStreamingContext("LCANCELLED"))
				.LWORK_OPEN = CBool(R_Utility.R_GetStreamingContext("LWORK_OPEN"))
				.LWORK_INPROGRESS = CBool(R_Utility.R_GetStreamingContext("LWORK_INPROGRESS"))
				.LWORK_CLOSED = CBool(R_Utility.R_GetStreamingContext("LWORK_CLOSED"))
				.CLANGUAGE_ID = CStr(R_Utility.R_GetStreamingContext("CLANGUAGE_ID"))
				.LENABLE_EFORM_PERIOD = CBool(R_Utility.R_GetStreamingContext("LENABLE_EFORM_PERIOD"))
			End With

			' All filter values reach the back end through this one DTO, and any field not set
			' above keeps its default value.
			llResult = lcls_00100.GenerateInquiry(lParam)

			If llResult IsNot Nothing Then

				' The rows are cut into byte blocks sized by the shared CHUNK_SIZE setting, so the
				' result travels as a sequence of pieces rather than one payload.
				llDataStream = R_Utility.R_GetChunkData(Of BPI00100Common.BPI00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				' NameOf writes the method's own name into the message, so renaming this method
				' changes the name the message carries.
				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00100StreamingService.GenerateInquiry))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		' This sits outside the Try so the error it raises is not caught again by the Catch above.
		' When nothing was added, execution falls through to the return.
		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Same flow as GenerateInquiry, but the only filter taken from the context is the property id.
	''' </summary>
	Public Function GetCmbEFormType() As System.ServiceModel.Channels.Message Implements IBPI00100StreamingService.GetCmbEFormType
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPI00100Back.BPI00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00100Back.BPI00100DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00100Common.BPI00100StreamDTO)
		Try

			With lParam
				.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
			End With

			llResult = lcls_00100.GetCmbEFormType(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00100Common.BPI00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00100StreamingService.GetCmbEFormType))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Unlike the other two methods, this one filters by company and user instead of by property.
	''' </summary>
	Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBPI00100StreamingService.GetCmbProperty
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPI00100Back.BPI00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPI00100Back.BPI00100DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPI00100Common.BPI00100StreamDTO)
		Try

			With lParam
				.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
				.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
			End With

			llResult = lcls_00100.GetCmbProperty(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPI00100Common.BPI00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPI00100StreamingService.GetCmbProperty))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function
End Class
