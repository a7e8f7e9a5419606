' Serves five read-only lists as streamed WCF messages, and builds each one the same way. Request
' parameters are read from the streaming context rather than from method arguments. A new
' BPT00300CLS instance fetches a typed list, which is packed into byte chunks sized by the
' back-end CHUNK_SIZE and wrapped in a Message labelled with the operation's name. Nothing is
' shared between calls, because every method creates its own business object and error collector.
' Exceptions are gathered inside the Try and raised only after it, as a service exception, so the
' caller gets a message, Nothing, or a fault.
Imports BPT00300Back
Imports BPT00300Common
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel

Public Class BPT00300StreamingService
    Implements IBPT00300StreamingService

    Public Function getComboPropertyList() As System.ServiceModel.Channels.Message Implements IBPT00300StreamingService.getComboPropertyList
        ' Collects any exception from the Try, so it can be rethrown in service form at the end
        ' instead of escaping raw.
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00300CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As New BPT00300DTO

        Try
            ' Company and user come from the streaming context, so the client must set these keys
            ' before calling; the operation itself takes no arguments.
            loData.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loResult = loGetData.getComboPropertyList(loData)
            ' A Nothing result skips streaming and leaves loMemStream as Nothing, which is what
            ' the caller then receives; an empty list is still packed and sent.
            If loResult IsNot Nothing Then
                ' The type argument must match loResult's element type, ComboBoxDTO here; the list
                ' is packed into byte arrays using the shared CHUNK_SIZE.
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getComboPropertyList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        ' Raises a service exception only if something was added in the Catch; otherwise control
        ' reaches the return.
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getComboUnitList() As System.ServiceModel.Channels.Message Implements IBPT00300StreamingService.getComboUnitList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00300CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As New BPT00300DTO

        Try
            ' Unit lookup is keyed by property and tenant, not by company and user as the property
            ' combo is.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CTENANT_ID = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))

            loResult = loGetData.getComboUnitList(loData)
            If loResult IsNot Nothing Then
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getComboUnitList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getTransactionList() As System.ServiceModel.Channels.Message Implements IBPT00300StreamingService.getTransactionList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00300CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00300StreamDTO)
        Dim loData As New BPT00300DTO

        Try
            ' Transactions need the language key as well as property and user.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loGetData.getTransactionList(loData)
            If loResult IsNot Nothing Then
                ' Here the element type is BPT00300StreamDTO, unlike the ComboBoxDTO used by the
                ' two combo lists.
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00300StreamDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getTransactionList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getTenantList() As System.ServiceModel.Channels.Message Implements IBPT00300StreamingService.getTenantList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00300CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00300StreamDTO)
        Dim loData As New BPT00300DTO

        Try
            ' Only the property is sent, so every other field of loData keeps its default.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

            loResult = loGetData.getTenantList(loData)
            If loResult IsNot Nothing Then
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00300StreamDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getTenantList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getWorkingList() As System.ServiceModel.Channels.Message Implements IBPT00300StreamingService.getWorkingList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00300CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00300CommonDTO)
        Dim loData As New BPT00300DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            ' The working list adds the reference number to property, user and language, and its
            ' rows are BPT00300CommonDTO.
            loData.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loGetData.getWorkingList(loData)
            If loResult IsNot Nothing Then
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00300CommonDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                ' The label is the operation's own name, following the same pattern as every other
                ' method in this class.
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getWorkingList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

End Class
