Imports PMI00200Common
Imports PMI00200Back
Imports R_Common
Imports R_BackEnd


''' <summary>
''' Streams lookup lists and package-tracking inquiry data for PMI00200. No operation takes
''' arguments, so every input is read from the streaming context.
''' </summary>
Partial Public Class PMI00200StreamingService
    Implements IPMI00200StreamingService

    ''' <summary>
    ''' Fills a PMI00200DTO filter from nine streaming-context keys, runs
    ''' PMI00200CLS.GetPackageOutReport, and streams the PMI00200CommonDTO rows in chunks.
    ''' </summary>
    Public Function GetPackageOutReport() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetPackageOutReport
        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtnChunk As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMI00200DTO = New PMI00200DTO
        Dim loRtn As List(Of PMI00200CommonDTO)

        Try
            With loParameter
                ' Every key except LUSE_DATE is assigned as read, with no conversion or default.
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFROM_TOWER = R_Utility.R_GetStreamingContext("CFROM_TOWER")
                .CTO_TOWER = R_Utility.R_GetStreamingContext("CTO_TOWER")
                .CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
                .CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
                .CTRX_STATUS_CODE = R_Utility.R_GetStreamingContext("CTRX_STATUS_CODE")
                ' CBool turns text such as True or False into a Boolean; other text throws
                ' InvalidCastException, which the Catch collects.
                .LUSE_DATE = CBool(R_Utility.R_GetStreamingContext("LUSE_DATE"))
                .CDATE_OPTION = R_Utility.R_GetStreamingContext("CDATE_OPTION")

            End With

            ' The filter goes in as PMI00200DTO, but the rows come back as PMI00200CommonDTO.
            loRtn = loStreamingCls.GetPackageOutReport(loParameter)

            ' No rows object means no message, because loRtnMsg stays Nothing.
            If loRtn IsNot Nothing Then
                loRtnChunk = R_Utility.R_GetChunkData(Of PMI00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' AsEnumerable passes the chunk list as IEnumerable, and the name written with it
                ' is GetPackageOutReport.
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunk.AsEnumerable, "GetPackageOutReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Placed after the Try so that its thrown fault is not swallowed by the Catch.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

End Class
