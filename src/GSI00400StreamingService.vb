' Streams a company's e-mail list to the client. It reads CCOMPANY_ID from the streaming context,
' gets the list from GSI00400Cls, chunks it by CHUNK_SIZE and writes it as a Message labelled
' getEmailList.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports GSI00400Common
Imports GSI00400Back

Public Class GSI00400StreamingService
    Implements IGSI00400StreamingService

#Region "Streaming"
    Public Function getEmailList() As Message Implements IGSI00400StreamingService.getEmailList
        Dim loExec As R_Exception
        Dim loDb As GSI00400Cls
        Dim loPar As GSI00400DTO
        Dim loRtn As List(Of GSI00400StreamDTO)
        Dim loResult As Message
        Dim lcReturn As List(Of Byte())
        Dim loEx As Exception

        loExec = New R_Exception()
        loDb = New GSI00400Cls()
        loPar = New GSI00400DTO()
        loResult = Nothing

        ' Any failure in reading the context, fetching, chunking or writing is caught into loExec,
        ' and loResult then stays Nothing.
        Try
            With loPar
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            End With

            loRtn = loDb.getEmailList(loPar)

            lcReturn = R_Utility.R_GetChunkData(Of GSI00400StreamDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)

            loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcReturn.AsEnumerable, "getEmailList")
        Catch loEx
            loExec.Add(loEx)
        End Try

        loExec.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

#End Region

End Class
