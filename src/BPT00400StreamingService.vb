' Streams BPT00400 combo lists, the transaction list and the tenant list back to the client as
' chunked WCF messages. No method takes arguments. Each one fills a fresh BPT00400DTO from values
' the client placed in the streaming context, then gets a list from BPT00400CLS. It splits that
' list into byte chunks sized by R_BackGlobalVar.CHUNK_SIZE and writes them into a Message
' labelled with the method's own name. Exceptions are gathered in an R_Exception and passed to
' ConvertAndThrowToServiceExceptionIfErrors. A Nothing list produces a Nothing message.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports BPT00400Common
Imports BPT00400Back

Public Class BPT00400StreamingService
    Implements IBPT00400StreamingService

    Public Function getComboOvertimeList() As Message Implements IBPT00400StreamingService.getComboOvertimeList
        Dim loEx As New R_Exception
        Dim loProcess As New BPT00400CLS
        Dim lcCHUNKDatas As List(Of Byte())
        Dim loResult As Message = Nothing
        Dim loResultData As List(Of ComboBoxDTO)
        Dim loParam As BPT00400DTO

        ' The DTO is created outside the Try, so only the context reads and the fetch can fail
        ' into the collector.
        loParam = New BPT00400DTO

        Try

            ' Only the user id is read from the context; every other DTO field keeps whatever the
            ' constructor gave it.
            loParam.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loResultData = loProcess.getComboOvertimeList(loParam)

            ' A Nothing list skips chunking and leaves loResult as Nothing, while an empty list is
            ' still chunked and written as a message.
            If loResultData IsNot Nothing Then
                ' The list is cut into byte chunks of at most CHUNK_SIZE each, and WriteToMessage
                ' streams them under the label given.
                lcCHUNKDatas = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResultData, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcCHUNKDatas.AsEnumerable, "getComboOvertimeList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function getComboPropertyList() As Message Implements IBPT00400StreamingService.getComboPropertyList
        Dim loEx As New R_Exception
        Dim loProcess As New BPT00400CLS
        Dim lcCHUNKDatas As List(Of Byte())
        Dim loResult As Message = Nothing
        Dim loResultData As List(Of ComboBoxDTO)
        Dim loParam As BPT00400DTO

        loParam = New BPT00400DTO

        Try

            ' The property combo is filtered by both company and user, so the client must set both
            ' context keys before calling.
            loParam.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loParam.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loResultData = loProcess.getComboPropertyList(loParam)

            If loResultData IsNot Nothing Then
                lcCHUNKDatas = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResultData, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcCHUNKDatas.AsEnumerable, "getComboPropertyList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function getComboUnitList() As Message Implements IBPT00400StreamingService.getComboUnitList
        Dim loEx As New R_Exception
        Dim loProcess As New BPT00400CLS
        Dim lcCHUNKDatas As List(Of Byte())
        Dim loResult As Message = Nothing
        Dim loResultData As List(Of ComboBoxDTO)
        Dim loParam As BPT00400DTO

        loParam = New BPT00400DTO

        Try

            ' Units are keyed by property and tenant, unlike the other combos, which read no
            ' tenant.
            loParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loParam.CTENANT_ID = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))

            loResultData = loProcess.getComboUnitList(loParam)

            If loResultData IsNot Nothing Then
                lcCHUNKDatas = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResultData, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcCHUNKDatas.AsEnumerable, "getComboUnitList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function getTransactionList() As Message Implements IBPT00400StreamingService.getTransactionList
        Dim loEx As New R_Exception
        Dim loProcess As New BPT00400CLS
        Dim lcCHUNKDatas As List(Of Byte())
        Dim loResult As Message = Nothing
        Dim loResultData As List(Of BPT00400StreamDTO)
        Dim loParam As BPT00400DTO

        loParam = New BPT00400DTO

        Try

            ' The transaction list also reads CLANG_ID, the only method here that passes a
            ' language.
            loParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loParam.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loParam.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResultData = loProcess.getTransactionList(loParam)

            If loResultData IsNot Nothing Then
                ' Chunked as BPT00400StreamDTO rather than ComboBoxDTO, with the same CHUNK_SIZE.
                lcCHUNKDatas = R_Utility.R_GetChunkData(Of BPT00400StreamDTO)(loResultData, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcCHUNKDatas.AsEnumerable, "getTransactionList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function getTenantList() As Message Implements IBPT00400StreamingService.getTenantList
        Dim loEx As New R_Exception
        Dim loProcess As New BPT00400CLS
        Dim lcCHUNKDatas As List(Of Byte())
        Dim loResult As Message = Nothing
        Dim loResultData As List(Of BPT00400StreamDTO)
        Dim loParam As BPT00400DTO

        loParam = New BPT00400DTO

        Try

            ' The tenant list needs only the property id from the context.
            loParam.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

            loResultData = loProcess.getTenantList(loParam)

            If loResultData IsNot Nothing Then
                lcCHUNKDatas = R_Utility.R_GetChunkData(Of BPT00400StreamDTO)(loResultData, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcCHUNKDatas.AsEnumerable, "getTenantList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Reached after either branch, so a failure in any step from context read to message write
        ' surfaces here.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function
End Class
