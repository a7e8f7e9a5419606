' Serves the BPT00200 lists as streamed WCF messages in the same way as the BPT00100 streaming
' service, but against BPT00200CLS and BPT00200DTO. Each function copies the context keys it needs
' into a new BPT00200DTO, asks a new BPT00200CLS for a list, chunks it by
' R_BackGlobalVar.CHUNK_SIZE and wraps the chunks in a Message labelled with the function's name.
' A Nothing list is never chunked and yields a Nothing Message, while an empty list is still
' written. Errors are collected in an R_Exception and raised through
' ConvertAndThrowToServiceExceptionIfErrors after the Try, and nothing is stored between calls.
Imports BPT00200Back
Imports BPT00200Common
Imports R_BackEnd
Imports R_Common

Imports System.ServiceModel.Channels


Public Class BPT00200StreamingService
    Implements IBPT00200StreamingService

    ''' <summary>
    ''' Filters by property and tenant; the other DTO fields are not set here.
    ''' </summary>
    Public Function getComboUnitList() As Message Implements IBPT00200StreamingService.getComboUnitList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim lcByteDataList As List(Of Byte())
        ' Stays Nothing unless the result list is non-null, which is what the caller receives when
        ' the back end returns Nothing.
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of ComboBoxDTO)
        Dim loStreamParam As New BPT00200DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loStreamParam.CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")

            loResult = loBBData.getComboUnitList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The label passed to WriteToMessage is the function name, and the other four
                ' methods follow the same rule.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getComboUnitList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Outside the Try, so the Catch above cannot absorb what this call raises.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' Reads the same three context keys as the BPT00100 version, but its rows come back as
    ''' BPT00200StreamDTO.
    ''' </summary>
    Public Function getTransactionList() As Message Implements IBPT00200StreamingService.getTransactionList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00200StreamDTO)
        Dim loStreamParam As New BPT00200DTO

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
    ''' The only list here keyed by company instead of property; it reads CCOMPANY_ID and CUSER_ID.
    ''' </summary>
    Public Function getComboPropertyList() As Message Implements IBPT00200StreamingService.getComboPropertyList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of ComboBoxDTO)
        Dim loStreamParam As New BPT00200DTO

        Try
            loStreamParam.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loStreamParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loBBData.getComboPropertyList(loStreamParam)

            If loResult IsNot Nothing Then
                lcByteDataList = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcByteDataList, "getComboPropertyList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Only the property ID is supplied to the back end; no user, language or tenant key is read.
    ''' </summary>
    Public Function getTenantList() As Message Implements IBPT00200StreamingService.getTenantList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00200StreamDTO)
        Dim loStreamParam As New BPT00200DTO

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
    ''' The only method here that reads CREFERENCE_NO; its rows come back as BPT00200CommonDTO.
    ''' </summary>
    Public Function getWorkingList() As Message Implements IBPT00200StreamingService.getWorkingList

        Dim loEx As New R_Exception
        Dim loBBData As New BPT00200CLS
        Dim lcByteDataList As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loResult As List(Of BPT00200CommonDTO)
        Dim loStreamParam As New BPT00200DTO

        Try
            loStreamParam.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loStreamParam.CREFERENCE_NO = R_Utility.R_GetStreamingContext("CREFERENCE_NO")
            loStreamParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loStreamParam.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            loResult = loBBData.getWorkingList(loStreamParam)

            ' An empty list from getWorkingList still enters this block and is chunked; only
            ' Nothing skips it, leaving loRtn as Nothing.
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
