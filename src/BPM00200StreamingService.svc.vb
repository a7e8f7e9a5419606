' Streams tenant-related lists and a property combo to clients as chunked messages. Each method
' reads its filter values from the streaming context by key and asks a new BPM00200CLS for a list
' of DTOs. It splits that list into byte-array chunks of CHUNK_SIZE and wraps them in a Message
' named after the operation. The class is partial: its other part adds vehicle-type and discount
' lists against the same interface. Errors are gathered in an R_Exception and converted after the
' Try block.
Imports System.ServiceModel
Imports R_Common
Imports BPM00200Back
Partial Public Class BPM00200StreamingService
	Implements IBPM00200StreamingService
	Public Function GetTenantList() As Channels.Message Implements IBPM00200StreamingService.GetTenantList
		Dim loEx As New R_Exception()
		Dim loCls As New BPM00200CLS()
           Dim llcntData As List(Of Byte())
		Dim loResult As ServiceModel.Channels.Message = Nothing
           Dim loData As List(Of BPM00200Common.BPM00200StreamDTO)

           Dim lcParamCombo As String = ""

		Try
               ' The property ID comes from the streaming context, not from a method parameter, so
               ' the client's call context has to carry CPROPERTY_ID.
               lcParamCombo = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
               loData = loCls.GetTenantList(lcParamCombo)

               ' When the backend returns Nothing, no message is built and Nothing is returned; an
               ' empty list still goes through chunking and message writing.
               If loData IsNot Nothing Then
                   ' Chunking turns the DTO list into a list of byte arrays sized by CHUNK_SIZE,
                   ' which WriteToMessage then wraps under the operation name.
                   llcntData = R_Utility.R_GetChunkData(loData, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                   loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "GetTenantList")
               End If

		Catch ex As Exception
			loEx.Add(ex)
		End Try
		' Placed after the Try block, so an exception from the context reads, the chunking or the
		' message writing is reported through the same conversion.
		loEx.ConvertAndThrowToServiceExceptionIfErrors()
		Return loResult
       End Function

       Public Function GetTenantPropertyList() As Channels.Message Implements IBPM00200StreamingService.GetTenantPropertyList
           Dim loEx As New R_Exception()
           Dim loCls As New BPM00200CLS()
           Dim llcntData As List(Of Byte())
           Dim loResult As ServiceModel.Channels.Message = Nothing
           Dim loData As List(Of BPM00200Common.BPM00200StreamDTO)

           Dim lcParamPropId As String = ""
           Dim lcParamTenantId As String = ""

           Try
               ' Both the property and tenant IDs are read from the streaming context, and the key
               ' names must match what the client sets.
               lcParamPropId = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
               lcParamTenantId = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))
               loData = loCls.GetTenantPropertyList(lcParamPropId, lcParamTenantId)

               If loData IsNot Nothing Then
                   llcntData = R_Utility.R_GetChunkData(loData, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                   loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "GetTenantPropertyList")
               End If

           Catch ex As Exception
               loEx.Add(ex)
           End Try
           loEx.ConvertAndThrowToServiceExceptionIfErrors()

           Return loResult
       End Function

       ''' <summary>
       ''' Follows the same flow and the same two context keys as GetTenantPropertyList, but calls
       ''' the backend's document list and names the message GetTenantDocList.
       ''' </summary>
       Public Function GetTenantDocList() As Channels.Message Implements IBPM00200StreamingService.GetTenantDocList
           Dim loEx As New R_Exception()
           Dim loCls As New BPM00200CLS()
           Dim llcntData As List(Of Byte())
           Dim loResult As ServiceModel.Channels.Message = Nothing
           Dim loData As List(Of BPM00200Common.BPM00200StreamDTO)

           Dim lcParamPropId As String = ""
           Dim lcParamTenantId As String = ""

           Try
               lcParamPropId = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
               lcParamTenantId = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))
               loData = loCls.GetTenantDocList(lcParamPropId, lcParamTenantId)

               If loData IsNot Nothing Then
                   llcntData = R_Utility.R_GetChunkData(loData, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                   loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "GetTenantDocList")
               End If

           Catch ex As Exception
               loEx.Add(ex)
           End Try
           loEx.ConvertAndThrowToServiceExceptionIfErrors()

           Return loResult
       End Function

       Public Function GetCmbProperty() As Channels.Message Implements IBPM00200StreamingService.GetCmbProperty
           Dim loEx As New R_Exception()
           Dim loCls As New BPM00200CLS()
           Dim llcntData As List(Of Byte())
           Dim loResult As ServiceModel.Channels.Message = Nothing
           Dim larrEntity As New BPM00200DTO

           Try

               ' Company and user IDs are packed into a BPM00200DTO rather than passed separately,
               ' because the backend's GetCmbProperty takes an entity.
               larrEntity.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
               larrEntity.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

               Dim loData As List(Of BPM00200Common.BPM00200StreamDTO) = loCls.GetCmbProperty(larrEntity)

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
