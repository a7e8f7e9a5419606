' Serves five list queries as streamed WCF messages. Each public function follows the same path:
' it copies the filter values it needs from the streaming context, by key, into a fresh
' BPT00100DTO. It then passes that DTO to a new BPT00100CLS, splits the returned list into byte
' chunks using R_BackGlobalVar.CHUNK_SIZE and wraps those chunks in a Message labelled with the
' function's own name. The class keeps no fields, so calls share no state and need no particular
' order. Exceptions are gathered in an R_Exception and handed to
' ConvertAndThrowToServiceExceptionIfErrors after the Try block instead of leaving the method
' directly.
Imports System.ServiceModel.Channels
Imports BPT00100Back
Imports BPT00100Common
Imports R_BackEnd
Imports R_Common


Public Class BPT00100StreamingService
    Implements IBPT00100StreamingService

    ''' <summary>
    ''' Filters by company and user only; the other fields of the DTO are not set by this method
    ''' before it reaches the back end.
    ''' </summary>
    Public Function getComboPropertyList() As Message Implements IBPT00100StreamingService.getComboPropertyList

        ' Holds any exception caught inside the Try so that it is reported once, after the block,
        ' rather than from the middle of the method.
        Dim loEx As New R_Exception
        Dim loBBData As New BPT00100Back.BPT00100CLS
        Dim lcByteDataList As List(Of Byte())
        ' Stays Nothing unless a non-null result list is chunked, so a Nothing result from the
        ' back end reaches the caller as a Nothing Message.
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of ComboBoxDTO)
        Dim loStreamParam As New BPT00100Back.BPT00100DTO

        Try
            loStreamParam.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loStreamParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loBBData.getComboPropertyList(loStreamParam)

            ' Only Nothing is skipped here: an empty list is not Nothing, so it still goes through
            ' chunking and WriteToMessage.
            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The label given to WriteToMessage matches the function name in every method of
                ' this class; keep the two in step when adding or renaming an operation.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getComboPropertyList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Called after End Try, so an exception raised by this call cannot be caught and swallowed
        ' by the Catch above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Unlike getComboPropertyList, this filters on property and tenant rather than on company and
    ''' user.
    ''' </summary>
    Public Function getComboUnitList() As Message Implements IBPT00100StreamingService.getComboUnitList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00100Back.BPT00100CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of ComboBoxDTO)
        Dim loStreamParam As New BPT00100Back.BPT00100DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loStreamParam.CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")

            loResult = loBBData.getComboUnitList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getComboUnitList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Reads only CPROPERTY_ID, and its rows come back as BPT00100StreamDTO rather than
    ''' ComboBoxDTO.
    ''' </summary>
    Public Function getTenantList() As Message Implements IBPT00100StreamingService.getTenantList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00100Back.BPT00100CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00100StreamDTO)
        Dim loStreamParam As New BPT00100Back.BPT00100DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = loBBData.getTenantList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getTenantList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Adds CUSER_ID and CLANG_ID to the property filter before asking for the list.
    ''' </summary>
    Public Function getTransactionList() As Message Implements IBPT00100StreamingService.getTransactionList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00100Back.BPT00100CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00100StreamDTO)
        Dim loStreamParam As New BPT00100Back.BPT00100DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loStreamParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loStreamParam.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            loResult = loBBData.getTransactionList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getTransactionList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Reads four context keys and is the only method here that passes CREFERENCE_NO; rows come
    ''' back as BPT00100CommonDTO.
    ''' </summary>
    Public Function getWorkingList() As Message Implements IBPT00100StreamingService.getWorkingList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00100Back.BPT00100CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00100CommonDTO)
        Dim loStreamParam As New BPT00100Back.BPT00100DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loStreamParam.CREFERENCE_NO = R_Utility.R_GetStreamingContext("CREFERENCE_NO")
            loStreamParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loStreamParam.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            loResult = loBBData.getWorkingList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getWorkingList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

End Class
