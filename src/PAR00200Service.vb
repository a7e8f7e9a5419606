' Serves three streamed lists: property combobox entries, vehicle-type combobox entries and report
' rows. Every operation takes the same path. It fills a new PAR00200DTO from named
' streaming-context keys and calls the matching PAR00200CLS method. If the result is not Nothing,
' it chunks that result by R_BackGlobalVar.CHUNK_SIZE and writes it into a Message tagged with the
' operation's name. Each call builds its own objects, so no state carries over between requests,
' and failures surface only as service exceptions raised after the Try block.
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports PAR00200BACK
Imports PAR00200COMMON

Public Class PAR00200StreamingService
    Implements IPAR00200StreamingService

    Public Function GetCmbProperty() As Message Implements IPAR00200StreamingService.GetCmbProperty
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00200Back.PAR00200CLS
        loCls = New PAR00200Back.PAR00200CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00200Back.PAR00200DTO = New PAR00200Back.PAR00200DTO()

        Try
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.GetCmbProperty(loData)

            ' When the back end returns Nothing the method returns Nothing rather than an empty
            ' stream, so clients must handle a missing message.
            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' Each method passes its own operation name as the message tag. A copied method
                ' needs this string changed along with the back-end call.
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getCmbVehicleType() As Message Implements IPAR00200StreamingService.getCmbVehicleType
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00200Back.PAR00200CLS
        loCls = New PAR00200Back.PAR00200CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00200Back.PAR00200DTO = New PAR00200Back.PAR00200DTO()

        Try
            ' Vehicle types are filtered by CPROPERTY_ID and CUSER_ID. CCOMPANY_ID is not read
            ' here, unlike GetCmbProperty, so the property key must already be in the context.
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.getCmbVehicleType(loData)
            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getCmbVehicleType")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        ' Exceptions from the context reads, the back end or chunking all land in loExc. Because
        ' the throw happens before Return, a caller receives either a complete message, Nothing
        ' for a Nothing list, or a fault.
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getReport() As Message Implements IPAR00200StreamingService.getReport
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00200Back.PAR00200CLS
        loCls = New PAR00200Back.PAR00200CLS()

        Dim loRtn As List(Of PAR00200CommonDTO)
        Dim loData As PAR00200Back.PAR00200DTO = New PAR00200Back.PAR00200DTO()

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            ' The report adds CVEHICLE_TYPE to the property and period filters. No user or company
            ' key is read for it.
            loData.CVEHICLE_TYPE = R_Utility.R_GetStreamingContext("CVEHICLE_TYPE")
            loData.CPERIOD = R_Utility.R_GetStreamingContext("CPERIOD")

            loRtn = loCls.getReport(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of PAR00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getReport")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function
End Class

Public Class PAR00200Service
    Implements IPAR00200Service

    Public Sub Svc_R_Delete(ByVal poEntity As PAR00200Back.PAR00200DTO) Implements IPAR00200Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As PAR00200Back.PAR00200DTO) As PAR00200Back.PAR00200DTO Implements IPAR00200Service.Svc_R_GetRecord
    End Function

    Public Function Svc_R_Save(ByVal poEntity As PAR00200Back.PAR00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As PAR00200Back.PAR00200DTO Implements IPAR00200Service.Svc_R_Save
    End Function

End Class
