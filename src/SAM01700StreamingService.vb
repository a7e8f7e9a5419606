Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM01700Back

''' <summary>
''' Streams the history of one company. The id read from the streaming context under CompId is
''' passed to SAM01700Cls.GetHistory, and the resulting SAM01700DTO list is written into a WCF
''' Message named GetHistory.
''' </summary>
Public Class SAM01700StreamingService
    Implements ISAM01700StreamingService

    Public Sub Dummy(poPar As System.Collections.Generic.List(Of SAM01700Back.SAM01700DTO)) Implements ISAM01700StreamingService.Dummy

    End Sub

    Public Function GetHistory() As Message Implements ISAM01700StreamingService.GetHistory
        Dim lcResult As R_Exception
        Dim loObject As SAM01700Cls
        Dim loRtn As List(Of SAM01700DTO)
        Dim lcCompId As String
        Dim loRtnMessage As Message

        lcResult = New R_Exception
        loObject = New SAM01700Cls
        Try
            lcCompId = CType(R_Utility.R_GetStreamingContext("CompId"), String)

            loRtn = loObject.GetHistory(lcCompId)
            ' This list is not chunked into byte arrays first, unlike the locking and database
            ' lists. R_StreamUtility is typed to SAM01700DTO here and writes the DTOs themselves.
            loRtnMessage = R_StreamUtility(Of SAM01700DTO).WriteToMessage(loRtn, "GetHistory")
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtnMessage
    End Function

End Class
