' Adds two operations to the partial BPM00200StreamingService, both backed by BPM00202CLS: a
' vehicle-type combo list and a tenant discount list. Each packs streaming-context values into a
' BPM00202DTO, fetches a list, chunks it by CHUNK_SIZE and writes it into a named Message. Errors
' are handled the same way as in the class's other part.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports BPM00200Common
Imports BPM00200Back
Partial Public Class BPM00200StreamingService
	''' <summary>
	''' The class line here has no Implements clause; the interface is declared on the other partial
	''' part, which is what lets these Implements clauses compile.
	''' </summary>
	Public Function getCmbVehicleType() As Channels.Message Implements IBPM00200StreamingService.getCmbVehicleType
		Dim loEx As New R_Exception()
		Dim loCls As New BPM00202CLS()
		Dim llcntData As List(Of Byte())
		Dim loResult As ServiceModel.Channels.Message = Nothing
           ' Unlike the other streaming methods, this list is typed as ComboboxDTO rather than a
           ' stream DTO.
           Dim loData As List(Of BPM00200Common.ComboboxDTO)
           Dim loParam As New BPM00202DTO
           Try
               loParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
               loParam.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

               loData = loCls.getCmbVehicleType(loParam)

               If loData IsNot Nothing Then
                   llcntData = R_Utility.R_GetChunkData(loData, R_BackGlobalVar.CHUNK_SIZE)
                   loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "getCmbVehicleType")
               End If

           Catch ex As Exception
               loEx.Add(ex)
           End Try
           loEx.ConvertAndThrowToServiceExceptionIfErrors()
           Return loResult
       End Function

       Public Function getTenantDiscountList() As Channels.Message Implements IBPM00200StreamingService.getTenantDiscountList
           Dim loEx As New R_Exception()
           Dim loCls As New BPM00202CLS()
           Dim llcntData As List(Of Byte())
           Dim loParam As New BPM00202DTO
           Dim loResult As ServiceModel.Channels.Message = Nothing
           Try
               ' The discount lookup is filtered by property, tenant, unit, unit type and user,
               ' each read from the streaming context by its key.
               loParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
               loParam.CTENANT_ID = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))
               loParam.CUNIT_ID = CStr(R_Utility.R_GetStreamingContext("CUNIT_ID"))
               loParam.CUNIT_TYPE = CStr(R_Utility.R_GetStreamingContext("CUNIT_TYPE"))
               loParam.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

               Dim loData As List(Of BPM00200Common.BPM00200StreamDTO) = loCls.getTenantDiscountList(loParam)

               If loData IsNot Nothing Then
                   llcntData = R_Utility.R_GetChunkData(loData, R_BackGlobalVar.CHUNK_SIZE)
                   ' If the backend returns Nothing, this is skipped and the method returns
                   ' Nothing instead of a message.
                   loResult = R_StreamUtility(Of Byte()).WriteToMessage(llcntData.AsEnumerable, "getTenantDiscountList")
               End If

           Catch ex As Exception
               loEx.Add(ex)
           End Try
           loEx.ConvertAndThrowToServiceExceptionIfErrors()
           Return loResult
       End Function
End Class
