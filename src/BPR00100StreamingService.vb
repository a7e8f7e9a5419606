' Serves combo-box, lookup-list and report data as streamed messages. No operation takes
' arguments. Each reads its filters from the streaming context by key into a BPR00100DTO (or a
' plain property id string) and hands them to its own new BPR00100CLS. The returned list is
' converted into byte-array chunks sized by R_BackGlobalVar.CHUNK_SIZE and written into a Message
' labelled with the operation name. Exceptions raised while reading the context, querying or
' writing the message are gathered into an R_Exception and raised again after the Try block, so a
' caller gets a message, Nothing, or a service fault.
Imports R_Common
Imports BPR00100Common
Imports BPR00100Back
Imports R_BackEnd

Public Class BPR00100StreamingService
    Implements IBPR00100StreamingService

    ''' <summary>
    ''' Reads only CPROPERTY_ID from the context, so every other DTO field keeps its default when it
    ''' reaches the back end.
    ''' </summary>
    Public Function GetCmbEFormType() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.GetCmbEFormType
        ' Holds exceptions caught in the Try so they can be rethrown together as a service
        ' exception once the block ends.
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            ' If the context gives Nothing for this key, CStr passes Nothing on rather than
            ' failing, and the back end receives an empty property id.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loResult = loCls.GetCmbEFormType(loData)
            ' When the back end returns Nothing, loMessage stays Nothing and the method returns
            ' Nothing without any error. An empty list is not Nothing, so it still goes through
            ' chunking and WriteToMessage.
            If loResult IsNot Nothing Then
                ' The type argument must match the element type of loResult. Combo methods use
                ' ComboBoxDTO, while report and lookup methods use BPR00100CommonDTO.
                loRtn = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' Each method passes its own name as the message label, so a rename of the
                ' operation should carry through to this string.
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "GetCmbEFormType")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        ' Sits after the Try so anything caught above is raised as a service exception. In that
        ' case the Return below is not reached.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            ' Unlike the other combo methods, this one filters by company and user rather than by
            ' property, so both keys must be in the context.
            loData.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loResult = loCls.GetCmbProperty(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    Public Function GetCmbUnitType() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.GetCmbUnitType
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of ComboBoxDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loResult = loCls.GetCmbUnitType(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "GetCmbUnitType")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    Public Function getReport() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.getReport
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            ' Copies nineteen context values into one DTO before a single back-end call. A context
            ' value that CStr or CBool cannot convert throws here and aborts the whole call, and
            ' the error is reported through loEx.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CPERIOD_FROM = CStr(R_Utility.R_GetStreamingContext("CPERIOD_FROM"))
            loData.CPERIOD_TO = CStr(R_Utility.R_GetStreamingContext("CPERIOD_TO"))
            loData.CREPORT_TYPE = CStr(R_Utility.R_GetStreamingContext("CREPORT_TYPE"))
            ' LALL_EFORM and CTRANSACTION_CODE are both read and sent. The back end decides which
            ' one applies, as it does for LALL_UNIT with CUNIT_ID.
            loData.LALL_EFORM = CBool(R_Utility.R_GetStreamingContext("LALL_EFORM"))
            loData.CTRANSACTION_CODE = CStr(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"))
            loData.LALL_UNIT = CBool(R_Utility.R_GetStreamingContext("LALL_UNIT"))
            loData.CUNIT_ID = CStr(R_Utility.R_GetStreamingContext("CUNIT_ID"))
            loData.CTENANT_ID = CStr(R_Utility.R_GetStreamingContext("CTENANT_ID"))
            ' The seven status flags from LDRAFT to LCANCELLED are each converted separately. All
            ' seven reach the back end whatever their values.
            loData.LDRAFT = CBool(R_Utility.R_GetStreamingContext("LDRAFT"))
            loData.LOPEN = CBool(R_Utility.R_GetStreamingContext("LOPEN"))
            loData.LINPROGRESS = CBool(R_Utility.R_GetStreamingContext("LINPROGRESS"))
            loData.LAPPROVED = CBool(R_Utility.R_GetStreamingContext("LAPPROVED"))
            loData.LCLOSED = CBool(R_Utility.R_GetStreamingContext("LCLOSED"))
            loData.LREJECTED = CBool(R_Utility.R_GetStreamingContext("LREJECTED"))
            loData.LCANCELLED = CBool(R_Utility.R_GetStreamingContext("LCANCELLED"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loData.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            ' The whole report comes back as one list and is only split into chunks afterwards, so
            ' its full size is held in memory here.
            loResult = loCls.getReport(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "getReport")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    ''' <summary>
    ''' Reads the same five keys as getSubReport2 but not LAPPROVAL_ONLY, and calls a different
    ''' back-end method.
    ''' </summary>
    Public Function getSubReport() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.getSubReport
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CTRANSACTION_CODE = CStr(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loData.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loResult = loCls.getSubReport(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "getSubReport")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    Public Function geteFormLookupList() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.geteFormLookupList
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CTRANSACTION_CODE = CStr(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"))
            loResult = loCls.geteFormLookupList(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "geteFormLookupList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    ''' <summary>
    ''' Passes the property id as a plain string, with no DTO, because the back-end lookup takes
    ''' only that value.
    ''' </summary>
    Public Function getTenantLookupList() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.getTenantLookupList
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim lcPropertyId As String
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing

        Try
            lcPropertyId = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loResult = loCls.getTenantLookupList(lcPropertyId)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "getTenantLookupList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    ''' <summary>
    ''' Follows the same steps as getTenantLookupList, with the same single CPROPERTY_ID key, but
    ''' calls the unit lookup on the back end.
    ''' </summary>
    Public Function getUnitLookupList() As System.ServiceModel.Channels.Message Implements IBPR00100StreamingService.getUnitLookupList
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim lcPropertyId As String
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing

        Try
            lcPropertyId = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loResult = loCls.getUnitLookupList(lcPropertyId)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "getUnitLookupList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function

    Public Function getSubReport2() As ServiceModel.Channels.Message Implements IBPR00100StreamingService.getSubReport2
        Dim loEx As New R_Exception
        Dim loRtn As List(Of Byte())
        Dim loResult As List(Of BPR00100CommonDTO)
        Dim loData As BPR00100DTO
        Dim loCls As New BPR00100Back.BPR00100CLS
        Dim loMessage As System.ServiceModel.Channels.Message = Nothing
        loData = New BPR00100DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CTRANSACTION_CODE = CStr(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loData.CREFERENCE_NO = CStr(R_Utility.R_GetStreamingContext("CREFERENCE_NO"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            ' This is the only input that differs from getSubReport. A missing or unconvertible
            ' value fails the call through loEx instead of defaulting.
            loData.LAPPROVAL_ONLY = CBool(R_Utility.R_GetStreamingContext("LAPPROVAL_ONLY"))
            loResult = loCls.getSubReport2(loData)
            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BPR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable, "getSubReport2")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMessage
    End Function
End Class
