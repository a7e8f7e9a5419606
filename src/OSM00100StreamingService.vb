' Serves lookup lists as streamed WCF messages. Each function fills a parameter DTO from named
' values in the streaming context and passes it to a back-end class created new for that call. It
' then turns the returned list into a list of byte arrays using R_BackGlobalVar.CHUNK_SIZE and
' writes them into a Message labelled with the function's own name. No state is shared between
' calls or functions. Exceptions from any step are collected in an R_Exception and handed to
' ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports OSM00100Back
Imports R_BackEnd
Imports R_Common
Imports OSM00100Common

Public Class OSM00100StreamingService : Implements IOSM00100StreamingService
    ''' <summary>
    ''' Reads only company ID and user login from the context, and only those two values reach
    ''' OSM00100CLS.GetCmbProperty.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSM00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSM00100DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSM00100DTO
        Dim loReturn As List(Of OSM00100CommonDTO)

        Try
            With loParam
                ' Context values are looked up by exact key string, so renaming a DTO property
                ' does not change which key is read; keys and what the caller stores must be kept
                ' in step.
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")
            End With

            loReturn = loCls.GetCmbProperty(loParam)

            ' When the back end returns Nothing, chunking is skipped, loResult stays Nothing, and
            ' that is what the caller gets unless an error was recorded.
            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                ' The label given to WriteToMessage is the operation name, and every method here
                ' passes its own function name; keep this when adding an operation.
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call sits after the Try rather than inside it, so exceptions from context reading,
        ' the back-end call and chunking all reach this one point; if it returns, loResult goes
        ' back as built.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function GetVendorList() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSM00100StreamingService.GetVendorList
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSM00100DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSM00100DTO
        Dim loReturn As List(Of OSM00100CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                ' CFILTER is forwarded as read, together with company and property, to
                ' OSM00100CLS.GetVendorList.
                .CFILTER = R_Utility.R_GetStreamingContext("CFILTER")
            End With

            loReturn = loCls.GetVendorList(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetVendorList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' The query uses OSM00103CLS and OSM00103DTO, but the list still holds OSM00100CommonDTO
    ''' items, the same item type the vendor list streams.
    ''' </summary>
    Public Function GetVendorUserList() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSM00100StreamingService.GetVendorUserList
        Dim loEx As New R_Exception
        Dim loCls As New OSM00103CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSM00103DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSM00103DTO
        Dim loReturn As List(Of OSM00100CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
            End With

            loReturn = loCls.GetVendorUserList(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetVendorUserList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function GetCmbUserRoleList() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSM00100StreamingService.GetCmbUserRoleList
        Dim loEx As New R_Exception
        Dim loCls As New OSM00103CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSM00103DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSM00103DTO
        ' Only CLANG_ID is read from the context, and no company ID is set. The result is a list
        ' of ComboBoxDTO rather than OSM00100CommonDTO.
        Dim loReturn As List(Of ComboBoxDTO)

        Try
            With loParam
                .CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            End With

            loReturn = loCls.GetCmbUserRoleList(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetCmbUserRoleList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Reads the same company, property and vendor keys as GetVendorUserList, but the DTO and query
    ''' come from OSM00100DayOffDTO and OSM00100DayOffCLS.
    ''' </summary>
    Public Function GetCustomDayOffList() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSM00100StreamingService.GetCustomDayOffList
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100DayOffCLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSM00100DayOffDTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSM00100DayOffDTO
        Dim loReturn As List(Of OSM00100CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
            End With

            loReturn = loCls.GetCustomDayOffList(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetCustomDayOffList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
