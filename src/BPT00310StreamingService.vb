' Streams five lookup lists for the BPT00310 module as WCF messages, using the same pattern as the
' BPT00300 streaming service but backed by BPT00310CLS and its DTOs. In each operation the inputs
' are pulled from the streaming context by key, and the business class returns a typed list. That
' list is cut into byte arrays bounded by CHUNK_SIZE and written into a Message named after the
' operation. Each call builds its own objects, so no state is shared. Failures are held in an
' R_Exception and raised as a service exception once the Try has finished.
Imports BPT00310Back
Imports BPT00310Common
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel

Public Class BPT00310StreamingService
    Implements IBPT00310StreamingService

    Public Function getComboPropertyList() As System.ServiceModel.Channels.Message Implements IBPT00310StreamingService.getComboPropertyList
        ' Holds caught exceptions until the end of the method, so a failure in reading the
        ' context, fetching or packing is reported the same way.
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00310CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As New BPT00310DTO

        Try
            ' These keys must be present in the streaming context set by the client, because the
            ' method has no parameters to carry them.
            loData.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loResult = loGetData.getComboPropertyList(loData)
            ' When the business call returns Nothing, no message is built and the method returns
            ' Nothing without an error.
            If loResult IsNot Nothing Then
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getComboPropertyList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        ' Raises the collected errors as a service exception; with none collected it does nothing.
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getComboUnitList() As System.ServiceModel.Channels.Message Implements IBPT00310StreamingService.getComboUnitList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00310CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As New BPT00310DTO

        Try
            ' Units are looked up by the property and tenant keys rather than by company and user.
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

    Public Function getTransactionList() As System.ServiceModel.Channels.Message Implements IBPT00310StreamingService.getTransactionList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00310CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00310StreamDTO)
        Dim loData As New BPT00310DTO

        Try
            ' For transactions, the language key is read alongside property and user.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loGetData.getTransactionList(loData)
            If loResult IsNot Nothing Then
                ' The chunking call's type argument is BPT00310StreamDTO to match the list type,
                ' so changing one requires changing the other.
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00310StreamDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getTransactionList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getTenantList() As System.ServiceModel.Channels.Message Implements IBPT00310StreamingService.getTenantList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00310CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00310StreamDTO)
        Dim loData As New BPT00310DTO

        Try
            ' Tenants are listed by property alone, and the other loData fields stay unset.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))

            loResult = loGetData.getTenantList(loData)
            If loResult IsNot Nothing Then
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00310StreamDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getTenantList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMemStream

    End Function

    Public Function getWorkingList() As System.ServiceModel.Channels.Message Implements IBPT00310StreamingService.getWorkingList
        Dim lcEx As New R_Exception
        Dim loGetData As New BPT00310CLS
        Dim loMemStream As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of BPT00310CommonDTO)
        Dim loData As New BPT00310DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            ' Besides property, user and language, the working list needs the reference number
            ' from the context.
            loData.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loResult = loGetData.getWorkingList(loData)
            If loResult IsNot Nothing Then
                ' Rows here are BPT00310CommonDTO, so the chunking type argument differs from the
                ' one used by the transaction and tenant lists.
                Dim loListOfByte As List(Of Byte()) = R_Common.R_Utility.R_GetChunkData(Of BPT00310CommonDTO)(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loMemStream = R_Common.R_StreamUtility(Of Byte()).WriteToMessage(loListOfByte.AsEnumerable(), "getWorkingList")
            End If
        Catch ex As Exception
            lcEx.Add(ex)
        End Try
        lcEx.ConvertAndThrowToServiceExceptionIfErrors()
        ' Holds the chunked message, or Nothing when the business call returned Nothing.
        Return loMemStream

    End Function

End Class
