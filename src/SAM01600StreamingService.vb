Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM01600Common
Imports SAM01600Back


''' <summary>
''' Streams lists of database names and server names to the caller as WCF Messages. Each operation
''' builds a ParameterDTO from values the caller placed in the streaming context, asks SAM01600Cls
''' for the list, splits it into byte chunks of R_BackGlobalVar.CHUNK_SIZE and writes the chunks
''' into a message named after the operation. Errors from any step inside the Try are collected in
''' an R_Exception and raised through ConvertAndThrowToServiceExceptionIfErrors.
''' </summary>
Public Class SAM01600StreamingService
    Implements ISAM01600StreamingService

    Public Function GetDatabaseName() As Message Implements ISAM01600StreamingService.GetDatabaseName
        Dim lcResult As R_Exception
        Dim loObject As SAM01600Cls
        Dim loParamDTO As ParameterDTO
        Dim llNewData As List(Of Byte())
        Dim loResult As Message
        Dim loRtnDTO As List(Of DatabaseDTOnon)

        lcResult = New R_Exception
        loObject = New SAM01600Cls()
        loParamDTO = New ParameterDTO()
        llNewData = New List(Of Byte())

        Try
            With loParamDTO
                ' The database lookup takes both InstanceMode and ConnectionString from the
                ' context, while GetServerName below needs only InstanceMode.
                .InstanceMode = CType(R_Utility.R_GetStreamingContext("InstanceMode"), Integer)
                .ConnectionString = CType(R_Utility.R_GetStreamingContext("ConnectionString"), String)
            End With

            ' The DatabaseDTOnon items are chunked into bytes before writing, so the message
            ' carries byte arrays rather than the DTOs.
            loRtnDTO = loObject.GetDatabaseName(loParamDTO)

            llNewData = R_Utility.R_GetChunkData(loRtnDTO, R_BackGlobalVar.CHUNK_SIZE)
            loResult = R_StreamUtility(Of Byte()).WriteToMessage(llNewData, "GetDatabaseName")

        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function GetServerName() As Message Implements ISAM01600StreamingService.GetServerName
        Dim lcResult As R_Exception
        Dim loObject As SAM01600Cls
        Dim loParamDTO As ParameterDTO
        Dim loRtnDTO As List(Of ServerDTOnon)
        Dim llNewData As List(Of Byte())
        Dim loResult As Message
        lcResult = New R_Exception
        loObject = New SAM01600Cls()
        loParamDTO = New ParameterDTO()
        llNewData = New List(Of Byte())
        Try
            ' Only InstanceMode is set here, so ConnectionString keeps whatever value a new
            ' ParameterDTO starts with.
            loParamDTO.InstanceMode = CType(R_Utility.R_GetStreamingContext("InstanceMode"), Integer)

            loRtnDTO = loObject.GetServerName(loParamDTO)

            ' The server list is chunked the same way as the database list, so a receiver reads
            ' both messages as sequences of byte arrays.
            llNewData = R_Utility.R_GetChunkData(loRtnDTO, R_BackGlobalVar.CHUNK_SIZE)
            loResult = R_StreamUtility(Of Byte()).WriteToMessage(llNewData, "GetServerName")
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Sub Dummy(poPar2 As System.Collections.Generic.List(Of SAM01600Back.DatabaseDTO), poPar3 As System.Collections.Generic.List(Of SAM01600Back.ServerDTO)) Implements ISAM01600StreamingService.Dummy
    End Sub
End Class
