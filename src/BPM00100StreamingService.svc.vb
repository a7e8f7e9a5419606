' Streams the lists behind the BPM00100 property screens: property lists, user and language combo
' sources, assigned users and an activity check. Each method reads its inputs by key from the
' streaming context and calls either BPM00100CLS or BPM00100UserAssignmentCLS. The returned
' BPM00100StreamDTO list is turned into byte chunks of R_BackGlobalVar.CHUNK_SIZE inside a Message
' named after the method. Exceptions are collected in an R_Exception and raised through
' ConvertAndThrowToServiceExceptionIfErrors after the Try block, and a Nothing list yields a
' Nothing message.
Imports R_BackEnd
Imports R_Common
Imports BPM00100Common

Public Class BPM00100StreamingService
	Implements IBPM00100StreamingService

	Function GET_PROPERTY_LIST() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.GET_PROPERTY_LIST
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPM00100Back.BPM00100DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			' LNEW, LACTIVE and LINACTIVE are read as separate booleans, so the caller must send
			' each status flag under its own key. CUSER_ID goes along with the property id.
			With lParam
				.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
				.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
				.LNEW = CBool(R_Utility.R_GetStreamingContext("LNEW"))
				.LACTIVE = CBool(R_Utility.R_GetStreamingContext("LACTIVE"))
				.LINACTIVE = CBool(R_Utility.R_GetStreamingContext("LINACTIVE"))
			End With

			llResult = lcls_00100.GET_PROPERTY_LIST(lParam)

			If llResult IsNot Nothing Then

				' Chunking splits the rows into pieces sized by CHUNK_SIZE so the list can be
				' written to the message as a sequence of byte blocks.
				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.GET_PROPERTY_LIST))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Uses BPM00100UserAssignmentCLS instead of BPM00100CLS, and passes the property id as a bare
	''' string rather than inside a DTO.
	''' </summary>
	Function GetCmbUser() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.GetCmbUser
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100UserAssignmentCLS
		Dim llDataStream As New List(Of Byte())
		Dim lcPropertyID As String
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			lcPropertyID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

			llResult = lcls_00100.GetCmbUser(lcPropertyID)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.GetCmbUser))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Same inputs and back-end class as GetCmbUser; only the back-end method that is called
	''' differs.
	''' </summary>
	Function GetList_BPM_PROPERTY_USER() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.GetList_BPM_PROPERTY_USER
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100UserAssignmentCLS
		Dim llDataStream As New List(Of Byte())
		Dim lcPropertyID As String
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			lcPropertyID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

			llResult = lcls_00100.GetList_BPM_PROPERTY_USER(lcPropertyID)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.GetList_BPM_PROPERTY_USER))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' The language id read here goes into the DTO's CLANG_ID, and no property or company key is
	''' read.
	''' </summary>
	Function GetCmbLanguage() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.GetCmbLanguage
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lParam As New BPM00100Back.BPM00100DTO
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			With lParam
				.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
			End With

			llResult = lcls_00100.GetCmbLanguage(lParam)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.GetCmbLanguage))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Two context values are read as separate strings and passed by position, so their order must
	''' match the parameters of Check_RSP_ACTIVITY_VALIDITY.
	''' </summary>
	Function Check_RSP_ACTIVITY_VALIDITY() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.Check_RSP_ACTIVITY_VALIDITY
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100CLS
		Dim llDataStream As New List(Of Byte())
		Dim lcCOMPANY_ID As String
		Dim lcActivity_Code As String
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			lcCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
			' The activity code comes from the context key CACTION, not from a key named after the
			' activity code.
			lcActivity_Code = CStr(R_Utility.R_GetStreamingContext("CACTION"))

			llResult = lcls_00100.Check_RSP_ACTIVITY_VALIDITY(lcCOMPANY_ID, lcActivity_Code)

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.Check_RSP_ACTIVITY_VALIDITY))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function

	''' <summary>
	''' Reads nothing from the streaming context, so the list depends only on
	''' BPM00100UserAssignmentCLS.GetAllUserforLinQ.
	''' </summary>
	Function GetAllUserforLinQ() As System.ServiceModel.Channels.Message Implements IBPM00100StreamingService.GetAllUserforLinQ
		Dim lcls As New R_Exception
		Dim lcls_00100 As New BPM00100Back.BPM00100UserAssignmentCLS
		Dim llDataStream As New List(Of Byte())
		Dim lReturn As System.ServiceModel.Channels.Message = Nothing
		Dim llResult As List(Of BPM00100Common.BPM00100StreamDTO)
		Try

			llResult = lcls_00100.GetAllUserforLinQ()

			If llResult IsNot Nothing Then

				llDataStream = R_Utility.R_GetChunkData(Of BPM00100Common.BPM00100StreamDTO)(llResult, R_BackGlobalVar.CHUNK_SIZE)

				lReturn = R_StreamUtility(Of Byte()).WriteToMessage(llDataStream.AsEnumerable, NameOf(BPM00100StreamingService.GetAllUserforLinQ))
			End If

		Catch ex As Exception
			lcls.Add(ex)
		End Try

		' This is raised after the Try so the exception is not swallowed by the Catch. On success,
		' the message or Nothing is returned.
		lcls.ConvertAndThrowToServiceExceptionIfErrors()

		Return lReturn
	End Function
End Class
