Imports PMR00100Common
Imports PMR00100Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Streams the lookup lists and package summary report data for PMR00100.
''' </summary>
Public Class PMR00100StreamingService
    Implements IPMR00100StreamingService

    ''' <summary>
    ''' This reads CCOMPANY_ID and CUSER_LOGIN, like the PMI00200 property
    ''' list.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IPMR00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        ' A new PMR00100CLS is made per call, and the class keeps no fields, so requests share no
        ' state.
        Dim loStreamingCls As New PMR00100CLS
        Dim loRtnChunk As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMR00100DTO = New PMR00100DTO
        Dim loRtn As List(Of PMR00100CommonDTO)

        Try
            With loParameter
                ' Only the company and the login user filter the property list; no property id is
                ' read here.
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")

            End With

            ' The CLS call takes the whole PMR00100DTO, of which only two members were set.
            loRtn = loStreamingCls.GetCmbProperty(loParameter)

            If loRtn IsNot Nothing Then
                ' Rows are split into byte chunks using R_BackGlobalVar.CHUNK_SIZE before being
                ' written to one Message.
                loRtnChunk = R_Utility.R_GetChunkData(Of PMR00100CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' GetCmbProperty is the name written with the chunks, capitalised like the method.
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunk.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    ''' <summary>
    ''' Unlike the other two methods, this one passes a bare property id string, not a PMR00100DTO,
    ''' and streams ComboBoxDTO rows.
    ''' </summary>
    Public Function GetCmbTower() As System.ServiceModel.Channels.Message Implements IPMR00100StreamingService.GetCmbTower

        Dim lcPropertyId As String

        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMR00100CLS
        Dim loRtn As List(Of ComboBoxDTO)

        Dim loRtnChunk As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        ' Set to an empty string before the Try so the variable holds a value even if reading the
        ' context throws.
        lcPropertyId = ""

        Try
            ' Towers depend only on CPROPERTY_ID; CCOMPANY_ID is not read for this list.
            lcPropertyId = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loRtn = loStreamingCls.GetCmbTower(lcPropertyId)

            If loRtn IsNot Nothing Then
                loRtnChunk = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' The chunks are written under the name GetCmbTower.
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunk.AsEnumerable, "GetCmbTower")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Any exception from the context read or from GetCmbTower is raised here, after the Try.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    ''' <summary>
    ''' The summary report is filtered by one period, CPERIOD, not a date range, and it has no
    ''' status or date-option filter.
    ''' </summary>
    Public Function getPackageSummaryReport() As System.ServiceModel.Channels.Message Implements IPMR00100StreamingService.getPackageSummaryReport
        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMR00100CLS
        Dim loRtnChunk As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMR00100DTO = New PMR00100DTO
        Dim loRtn As List(Of PMR00100CommonDTO)

        Try
            ' Five keys are read unconditionally: company, property, a tower range given by
            ' CFROM_TOWER and CTO_TOWER, and the period.
            With loParameter
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFROM_TOWER = R_Utility.R_GetStreamingContext("CFROM_TOWER")
                .CTO_TOWER = R_Utility.R_GetStreamingContext("CTO_TOWER")
                .CPERIOD = R_Utility.R_GetStreamingContext("CPERIOD")
            End With

            ' Rows come back as PMR00100CommonDTO, the same row type that GetCmbProperty streams.
            loRtn = loStreamingCls.getPackageSummaryReport(loParameter)

            ' A Nothing result returns a Nothing message, not an empty stream.
            If loRtn IsNot Nothing Then
                loRtnChunk = R_Utility.R_GetChunkData(Of PMR00100CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' The name passed is getPackageSummaryReport, lowercase like the method and unlike
                ' the two names used above.
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunk.AsEnumerable, "getPackageSummaryReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This runs after the Try so that its own exception is not caught by the Catch above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        ' Returns either Nothing or the chunked Message built inside the Try.
        Return loRtnMsg
    End Function
End Class
