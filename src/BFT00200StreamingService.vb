' Serves list data for combo boxes and a venue list as streamed WCF messages. No method takes
' parameters; each reads its filter values from the streaming context by key, so callers must set
' those keys first. Each copies the values into a new BFT00200DTO and asks a fresh BFT00200CLS for
' the list. It then splits the list into byte chunks sized by R_BackGlobalVar.CHUNK_SIZE and
' writes them into a Message tagged with its own name. Errors follow the R_Exception pattern, and
' a Nothing list yields a Nothing message.
Imports System.ServiceModel
Imports R_BackEnd
Imports R_Common
Imports BFT00200Back
Imports BFT00200Common
Public Class BFT00200StreamingService
    Implements IBFT00200StreamingService

    Public Function GetCmbDeptCode() As System.ServiceModel.Channels.Message Implements IBFT00200StreamingService.GetCmbDeptCode
        Dim loEx As New R_Exception()
        ' Stays Nothing unless the CLS returns a list, so the caller can receive Nothing without
        ' any error being raised.
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim lcPropId As String
        Dim lcTranCode As String
        Dim lcUserId As String
        Dim loCls As BFT00200CLS
        Dim lloDto As New BFT00200DTO
        Dim RecordList As List(Of BFT00200Common.ComboBoxDTO)
        Dim StreamCollection As List(Of Byte())

        ' Created before the Try, so an exception from the constructor is not gathered into loEx
        ' and leaves the method directly.
        loCls = New BFT00200CLS()
        Try
            ' The keys are literal strings that must match those the client places in the
            ' streaming context. These three values become the filter for the department list.
            lcPropId = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcTranCode = CType(R_Utility.R_GetStreamingContext("CTRANSACTION_CODE"), String)
            lcUserId = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lloDto.CPROPERTY_ID = lcPropId
            lloDto.CTRANSACTION_CODE = lcTranCode
            lloDto.CUSER_ID = lcUserId

            RecordList = loCls.GetCmbDeptCode(lloDto)

            ' Only a Nothing list skips streaming; an empty list is still chunked and written into
            ' a message.
            If RecordList IsNot Nothing Then
                ' The type argument must match the list's element type: ComboBoxDTO here and in
                ' GetCmbProperty, BFT00200CommonDTO in the facility and venue methods.
                StreamCollection = R_Utility.R_GetChunkData(Of BFT00200Common.ComboBoxDTO)(RecordList, R_BackGlobalVar.CHUNK_SIZE)
                ' The name passed as the second argument is kept equal to the method's own name in
                ' every method of this class.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(StreamCollection.AsEnumerable, "GetCmbDeptCode")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function getCmbFacilityList() As System.ServiceModel.Channels.Message Implements IBFT00200StreamingService.getCmbFacilityList
        Dim loEx As New R_Exception()
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim lcPropertyId As String
        Dim lcLanguageId As String
        Dim loCls As BFT00200CLS
        Dim lloDto As New BFT00200DTO
        Dim RecordList As List(Of BFT00200Common.BFT00200CommonDTO)
        Dim StreamCollection As List(Of Byte())

        loCls = New BFT00200CLS()
        Try
            lcPropertyId = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            ' The language is read alongside the property, so the facility list is requested per
            ' property and language.
            lcLanguageId = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            lloDto.CPROPERTY_ID = lcPropertyId
            lloDto.CLANG_ID = lcLanguageId

            RecordList = loCls.getCmbFacilityList(lloDto)

            If RecordList IsNot Nothing Then
                StreamCollection = R_Utility.R_GetChunkData(Of BFT00200Common.BFT00200CommonDTO)(RecordList, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(StreamCollection.AsEnumerable, "getCmbFacilityList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBFT00200StreamingService.GetCmbProperty
        Dim loEx As New R_Exception()
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyId As String
        Dim lcUserId As String
        Dim loCls As BFT00200CLS
        Dim lloDto As New BFT00200DTO
        Dim RecordList As List(Of BFT00200Common.ComboBoxDTO)
        Dim StreamCollection As List(Of Byte())

        loCls = New BFT00200CLS()
        Try
            ' This list is filtered by company and user rather than by property, unlike every
            ' other method here.
            lcCompanyId = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            lcUserId = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lloDto.CCOMPANY_ID = lcCompanyId
            lloDto.CUSER_ID = lcUserId

            RecordList = loCls.GetCmbProperty(lloDto)

            If RecordList IsNot Nothing Then
                StreamCollection = R_Utility.R_GetChunkData(Of BFT00200Common.ComboBoxDTO)(RecordList, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(StreamCollection.AsEnumerable, "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function getCmbVenueList() As System.ServiceModel.Channels.Message Implements IBFT00200StreamingService.getCmbVenueList
        Dim loEx As New R_Exception()
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim lcPropertyId As String
        Dim lcFacilityCode As String
        Dim lcLanguageId As String
        Dim loCls As BFT00200CLS
        Dim lloDto As New BFT00200DTO
        Dim RecordList As List(Of BFT00200Common.BFT00200CommonDTO)
        Dim StreamCollection As List(Of Byte())

        loCls = New BFT00200CLS()
        Try
            lcPropertyId = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            ' The facility code narrows venues to one facility, on top of the property and
            ' language filters.
            lcFacilityCode = CType(R_Utility.R_GetStreamingContext("CFACILITY_CODE"), String)
            lcLanguageId = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            lloDto.CPROPERTY_ID = lcPropertyId
            lloDto.CFACILITY_CODE = lcFacilityCode
            lloDto.CLANG_ID = lcLanguageId

            RecordList = loCls.getCmbVenueList(lloDto)

            If RecordList IsNot Nothing Then
                StreamCollection = R_Utility.R_GetChunkData(Of BFT00200Common.BFT00200CommonDTO)(RecordList, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(StreamCollection.AsEnumerable, "getCmbVenueList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function getMaintainVenueList() As System.ServiceModel.Channels.Message Implements IBFT00200StreamingService.getMaintainVenueList
        Dim loEx As New R_Exception()
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim lcPropertyId As String
        Dim lcUserId As String
        Dim loCls As BFT00200CLS
        Dim lloDto As New BFT00200DTO
        Dim RecordList As List(Of BFT00200Common.BFT00200CommonDTO)
        Dim StreamCollection As List(Of Byte())

        loCls = New BFT00200CLS()
        Try
            ' Property and user scope this list; no language key is read, unlike the venue combo
            ' above.
            lcPropertyId = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcUserId = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lloDto.CPROPERTY_ID = lcPropertyId
            lloDto.CUSER_ID = lcUserId

            RecordList = loCls.getMaintainVenueList(lloDto)

            If RecordList IsNot Nothing Then
                StreamCollection = R_Utility.R_GetChunkData(Of BFT00200Common.BFT00200CommonDTO)(RecordList, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(StreamCollection.AsEnumerable, "getMaintainVenueList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        ' Nothing here means the CLS returned no list, so callers must handle a Nothing message as
        ' well as a filled one.
        Return loRtn
    End Function
End Class
