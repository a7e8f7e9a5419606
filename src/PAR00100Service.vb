' Returns two streamed lists to clients: property combobox entries and report rows. Each operation
' fills a fresh PAR00100DTO from named keys in the call's streaming context and asks a new
' PAR00100CLS for a list. It then splits that list into byte chunks of R_BackGlobalVar.CHUNK_SIZE
' and writes them into a WCF Message. Nothing is shared between calls. Errors are gathered in an
' R_Exception and rethrown as a service exception after the Try block.
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports PAR00100BACK
Imports PAR00100COMMON

Public Class PAR00100StreamingService
    Implements IPAR00100StreamingService

    Public Function GetCmbProperty() As Message Implements IPAR00100StreamingService.GetCmbProperty
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00100Back.PAR00100CLS
        loCls = New PAR00100Back.PAR00100CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00100Back.PAR00100DTO = New PAR00100Back.PAR00100DTO()

        Try
            ' Only these two keys are read for the property list, so the client must have put
            ' CCOMPANY_ID and CUSER_ID into the streaming context before calling.
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.GetCmbProperty(loData)

            ' A Nothing list leaves lreturn as Nothing, so the client gets no message at all. An
            ' empty but non-Nothing list is still chunked and sent.
            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        ' Any exception caught above is rethrown here, before Return, so a failed call never hands
        ' back a partial message.
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getReport() As Message Implements IPAR00100StreamingService.getReport
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00100Back.PAR00100CLS
        loCls = New PAR00100Back.PAR00100CLS()

        Dim loRtn As List(Of PAR00100CommonDTO)
        Dim loData As PAR00100Back.PAR00100DTO = New PAR00100Back.PAR00100DTO()

        Try
            ' The report is filtered by property and period only; company and user are not read
            ' here.
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CPERIOD = R_Utility.R_GetStreamingContext("CPERIOD")

            loRtn = loCls.getReport(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of PAR00100CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getReport")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function
End Class

Public Class PAR00100Service
    Implements IPAR00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As PAR00100Back.PAR00100DTO) Implements IPAR00100Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As PAR00100Back.PAR00100DTO) As PAR00100Back.PAR00100DTO Implements IPAR00100Service.Svc_R_GetRecord
    End Function

    Public Function Svc_R_Save(ByVal poEntity As PAR00100Back.PAR00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As PAR00100Back.PAR00100DTO Implements IPAR00100Service.Svc_R_Save
    End Function

End Class
