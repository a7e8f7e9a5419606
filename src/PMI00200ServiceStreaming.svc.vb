Imports PMI00200Common
Imports PMI00200Back
Imports R_Common
Imports R_BackEnd


''' <summary>
''' Streams lookup lists and package-tracking inquiry data for PMI00200. No operation takes
''' arguments, so every input is read from the streaming context.
''' </summary>
Public Class PMI00200StreamingService
    Implements IPMI00200StreamingService
    ''' <summary>
    ''' The category list depends only on the language id, CLANG_ID, taken from the streaming
    ''' context.
    ''' </summary>
    Function GetCmbPackageCategory() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbPackageCategory
        Dim lcRtn As String

        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtn As List(Of ComboBoxDTO)

        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        lcRtn = ""

        Try
            lcRtn = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtn = loStreamingCls.GetCmbPackageCategory(lcRtn)

            ' When the back end returns Nothing, no message is built and the method returns
            ' Nothing, not an empty stream.
            If loRtn IsNot Nothing Then
                ' The list is split into byte chunks sized by the shared CHUNK_SIZE setting before
                ' it is written to the reply.
                loRtnChunck = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetCmbPackageCategory")
            End If

        Catch ex As Exception
            ' Errors are collected instead of rethrown, so they all reach the client through one
            ' conversion step.
            loEx.Add(ex)
        End Try

        ' This sits outside the Try so that the exception it raises is not caught and re-added by
        ' the Catch above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    Public Function GetCmbPackagePosition() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbPackagePosition
        Dim lcRtn As String

        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtn As List(Of ComboBoxDTO)

        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        lcRtn = ""

        Try
            lcRtn = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtn = loStreamingCls.GetCmbPackagePosition(lcRtn)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetCmbPackagePosition")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    ''' <summary>
    ''' The property list is filtered by company and login user, so both context keys must be set by
    ''' the caller.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMI00200DTO = New PMI00200DTO
        Dim loRtn As List(Of PMI00200CommonDTO)

        Try
            With loParameter
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")
            End With

            loRtn = loStreamingCls.GetCmbProperty(loParameter)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of PMI00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function
    Public Function GetGridDetailList() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetGridDetailList
        Dim lcRtn As String

        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtn As List(Of PMI00200CommonDTO)

        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        lcRtn = ""

        Try
            ' The detail rows belong to one header and are looked up by its reference number
            ' alone.
            lcRtn = R_Utility.R_GetStreamingContext("CREFERENCE_NO")
            loRtn = loStreamingCls.GetGridDetailList(lcRtn)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of PMI00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetGridDetailList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    ''' <summary>
    ''' This reads the same nine context keys as GetPackageOutReport. A filter added to one needs
    ''' the same change in the other.
    ''' </summary>
    Public Function GetGridHeaderList() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetGridHeaderList
        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMI00200DTO = New PMI00200DTO
        Dim loRtn As List(Of PMI00200CommonDTO)

        Try
            With loParameter
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFROM_TOWER = R_Utility.R_GetStreamingContext("CFROM_TOWER")
                .CTO_TOWER = R_Utility.R_GetStreamingContext("CTO_TOWER")
                .CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
                .CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
                .CTRX_STATUS_CODE = R_Utility.R_GetStreamingContext("CTRX_STATUS_CODE")
                ' CBool accepts "True", "False" or a numeric string. Any other value, an empty one
                ' included, throws here, and the Catch below turns that into a service fault.
                .LUSE_DATE = CBool(R_Utility.R_GetStreamingContext("LUSE_DATE"))
                ' CDATE_OPTION and the from/to dates are passed through as text. The back end
                ' decides how LUSE_DATE combines them.
                .CDATE_OPTION = R_Utility.R_GetStreamingContext("CDATE_OPTION")

            End With

            loRtn = loStreamingCls.GetGridHeaderList(loParameter)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of PMI00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetGridHeaderList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    Public Function GetPackageOutReport() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetPackageOutReport
        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As PMI00200DTO = New PMI00200DTO
        Dim loRtn As List(Of PMI00200CommonDTO)

        Try
            With loParameter
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFROM_TOWER = R_Utility.R_GetStreamingContext("CFROM_TOWER")
                .CTO_TOWER = R_Utility.R_GetStreamingContext("CTO_TOWER")
                .CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
                .CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
                .CTRX_STATUS_CODE = R_Utility.R_GetStreamingContext("CTRX_STATUS_CODE")
                .LUSE_DATE = CBool(R_Utility.R_GetStreamingContext("LUSE_DATE"))
                .CDATE_OPTION = R_Utility.R_GetStreamingContext("CDATE_OPTION")

            End With

            loRtn = loStreamingCls.GetPackageOutReport(loParameter)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of PMI00200CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetPackageOutReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

    ''' <summary>
    ''' The towers come from the CPROPERTY_ID in the context, so a property must be chosen before
    ''' this list is asked for.
    ''' </summary>
    Public Function GetCmbTower() As System.ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbTower
        Dim lcRtn As String

        Dim loEx As New R_Exception
        Dim loStreamingCls As New PMI00200CLS
        Dim loRtn As List(Of ComboBoxDTO)

        Dim loRtnChunck As List(Of Byte())
        Dim loRtnMsg As System.ServiceModel.Channels.Message = Nothing
        lcRtn = ""

        Try
            lcRtn = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loRtn = loStreamingCls.GetCmbTower(lcRtn)

            If loRtn IsNot Nothing Then
                loRtnChunck = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                loRtnMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtnChunck.AsEnumerable, "GetCmbTower")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtnMsg
    End Function

End Class
