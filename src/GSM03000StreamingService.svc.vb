' Serves three lookups as streamed messages. Each method fills a new GSM03000DTO from
' streaming-context values, calls the matching method on a fresh GSM03000CLS, chunks the returned
' list by R_BackGlobalVar.CHUNK_SIZE, and writes the chunks into a message named after the method.
' One method returns ComboBoxDTO items and two return GSM03000CommonDTO items, and the generic
' chunk call must match that element type. Exceptions are collected during the work and raised
' once at the end.
Imports GSM03000Common
Imports R_Common
Imports R_BackEnd

Public Class GSM03000StreamingService
    Implements IGSM03000StreamingService

    Public Function GetCmbMenuList() As System.ServiceModel.Channels.Message Implements IGSM03000StreamingService.GetCmbMenuList
        Dim loEx As New R_Exception
        Dim loCls As New GSM03000Back.GSM03000CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResultMessage As System.ServiceModel.Channels.Message = Nothing
        ' The element type here is ComboBoxDTO, unlike the other two methods. The type argument of
        ' R_GetChunkData below therefore uses ComboBoxDTO too.
        Dim loResult As List(Of ComboBoxDTO)
        Dim loPar As New GSM03000Back.GSM03000DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)
            loResult = loCls.GetCmbMenuList(loPar)
            ' A Nothing list leaves loResultMessage as Nothing, and that value is what gets
            ' returned.
            If loResult IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loResultMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "GetCmbMenuList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        ' The throw happens outside the Try so it is not swallowed by the Catch above. It only
        ' takes effect when something was added to loEx.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResultMessage
    End Function

    Public Function getUserList() As System.ServiceModel.Channels.Message Implements IGSM03000StreamingService.getUserList
        Dim loEx As New R_Exception
        Dim loCls As New GSM03000Back.GSM03000CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResultMessage As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of GSM03000CommonDTO)
        Dim loPar As New GSM03000Back.GSM03000DTO

        Try
            ' This method reads only CCOMPANY_ID. CUSER_ID on loPar stays at the DTO's default.
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loResult = loCls.getUserList(loPar)
            If loResult IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM03000CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loResultMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getUserList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResultMessage
    End Function

    Public Function getUserMenuApprovalList() As System.ServiceModel.Channels.Message Implements IGSM03000StreamingService.getUserMenuApprovalList
        Dim loEx As New R_Exception
        Dim loCls As New GSM03000Back.GSM03000CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResultMessage As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of GSM03000CommonDTO)
        Dim loPar As New GSM03000Back.GSM03000DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            ' This method reads both company and user from the context, just as GetCmbMenuList
            ' does.
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)
            loResult = loCls.getUserMenuApprovalList(loPar)
            If loResult IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM03000CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The message tag keeps the method's lowercase-first spelling,
                ' getUserMenuApprovalList, exactly as in its name.
                loResultMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getUserMenuApprovalList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResultMessage
    End Function
End Class
