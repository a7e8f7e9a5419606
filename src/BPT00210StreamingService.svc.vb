' Serves BPT00210 lists as streamed WCF messages. Each method takes no arguments; it fills a
' BPT00210DTO only with values read by key from the streaming context, asks a new BPT00210CLS for
' a list, and chunks that list with R_BackGlobalVar.CHUNK_SIZE. The chunks are then written into a
' Message labelled with the method's name. Exceptions from reading the context, the backend or the
' chunking are collected and converted after the Try block.
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports BPT00210Back
Imports BPT00210Common

Public Class BPT00210StreamingService
    Implements IBPT00210StreamingService

    ''' <summary>
    ''' Reads the property and tenant ids from the streaming context, so the client must place both
    ''' keys there before calling.
    ''' </summary>
    Public Function getComboUnitList() As Message Implements IBPT00210StreamingService.getComboUnitList
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        ' A list of ComboBoxDTO.
        Dim loResult As List(Of BPT00210Common.ComboBoxDTO)

        Dim lcListByte As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loPar As New BPT00210DTO

        Try
            ' CStr converts the raw context value; a value that cannot be converted raises an
            ' exception that is collected like any backend failure.
            loPar.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loPar.CTENANT_ID = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))

            loResult = loClass.getComboUnitList(loPar)

            ' Only a Nothing result skips serialisation, so loRtn stays Nothing; an empty list is
            ' still chunked and written.
            If loResult IsNot Nothing Then
                ' Splits the serialised list into byte arrays bounded by the shared CHUNK_SIZE, so
                ' large lists travel as a sequence of pieces instead of one payload.
                lcListByte = R_Utility.R_GetChunkData(Of BPT00210Common.ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The name passed here matches the method name and labels the streamed message.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcListByte.AsEnumerable(), "getComboUnitList")
            End If

        Catch ex As Exception
            lcException.Add(ex)
        End Try
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        ' Nothing when the backend returned Nothing, otherwise the chunked message.
        Return loRtn
    End Function

    Public Function getTransactionList() As Message Implements IBPT00210StreamingService.getTransactionList
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As List(Of BPT00210Common.BPT00210StreamDTO)

        Dim lcListByte As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loPar As New BPT00210DTO

        Try
            ' Unlike getComboUnitList, this list uses property, user and language, and no tenant.
            loPar.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loPar.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loPar.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loClass.getTransactionList(loPar)

            If loResult IsNot Nothing Then
                lcListByte = R_Utility.R_GetChunkData(Of BPT00210Common.BPT00210StreamDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcListByte.AsEnumerable(), "getTransactionList")
            End If

        Catch ex As Exception
            lcException.Add(ex)
        End Try
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
    'getComboPropertyList
    Public Function getComboPropertyList() As Message Implements IBPT00210StreamingService.getComboPropertyList
        ' Reads company and user ids rather than a property id, since it supplies the property
        ' choices themselves.
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As List(Of BPT00210Common.ComboBoxDTO)

        Dim lcListByte As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loPar As New BPT00210DTO

        Try
            loPar.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loPar.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loResult = loClass.getComboPropertyList(loPar)

            If loResult IsNot Nothing Then
                lcListByte = R_Utility.R_GetChunkData(Of BPT00210Common.ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcListByte.AsEnumerable(), "getComboPropertyList")
            End If

        Catch ex As Exception
            lcException.Add(ex)
        End Try
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
    'getTenantList
    Public Function getTenantList() As Message Implements IBPT00210StreamingService.getTenantList
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As List(Of BPT00210Common.BPT00210StreamDTO)

        Dim lcListByte As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loPar As New BPT00210DTO

        Try
            ' Only the property id is set; every other field of loPar keeps whatever a new
            ' BPT00210DTO holds.
            loPar.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

            loResult = loClass.getTenantList(loPar)

            If loResult IsNot Nothing Then
                lcListByte = R_Utility.R_GetChunkData(Of BPT00210Common.BPT00210StreamDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcListByte.AsEnumerable(), "getTenantList")
            End If

        Catch ex As Exception
            lcException.Add(ex)
        End Try
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    'getWorkingList
    Public Function getWorkingList() As Message Implements IBPT00210StreamingService.getWorkingList
        Dim lcException As New R_Exception
        Dim loClass As New BPT00210CLS
        Dim loResult As List(Of BPT00210Common.BPT00210CommonDTO)

        Dim lcListByte As List(Of Byte())
        Dim loRtn As Message = Nothing

        Dim loPar As New BPT00210DTO

        Try
            ' Needs four context keys, including the reference number, so it lists items for one
            ' chosen transaction.
            loPar.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loPar.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loPar.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loPar.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loClass.getWorkingList(loPar)

            ' As in the other list methods, only a Nothing result leaves loRtn as Nothing.
            If loResult IsNot Nothing Then
                lcListByte = R_Utility.R_GetChunkData(Of BPT00210Common.BPT00210CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcListByte.AsEnumerable(), "getWorkingList")
            End If

        Catch ex As Exception
            lcException.Add(ex)
        End Try
        lcException.ConvertAndThrowToServiceExceptionIfErrors()

        ' Returned after the conversion call, so it reaches the caller only when no collected
        ' error was thrown.
        Return loRtn
    End Function

End Class
