' Exposes five streaming service operations, each answering with a list packed into a WCF Message.
' Every operation reads its filter values by key from the streaming context rather than from
' method arguments, copies them into a fresh BFI00100DTO and passes that to a new BFI00100CLS.
' When the back end returns a list that is not Nothing, the list is turned into byte chunks sized
' by R_BackGlobalVar.CHUNK_SIZE and written into a Message named after the operation. Exceptions
' are held in an R_Exception and raised as a service exception only after the Try block. No state
' is shared between calls, because each operation builds its own objects.
Imports R_Common
Imports BFI00100Back
Imports BFI00100Common
Imports R_BackEnd

Partial Public Class BFI00100StreamingService
    Implements IBFI00100StreamingService

    ''' <summary>
    ''' The client must put all nine keys in the streaming context before calling. Only these keys
    ''' are read, so any other field of loPar keeps its default value.
    ''' </summary>
    Public Function getBookingInquiryList() As System.ServiceModel.Channels.Message Implements IBFI00100StreamingService.getBookingInquiryList
        Dim loException As New R_Exception
        Dim loObj As New BFI00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFI00100 As List(Of BFI00100CommonDTO)
        Dim loPar As New BFI00100DTO

        Try
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.LALL_FACILITY = R_Utility.R_GetStreamingContext("LALL_FACILITY")
            loPar.CFACILITY_CODE = R_Utility.R_GetStreamingContext("CFACILITY_CODE")
            loPar.CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
            loPar.CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
            loPar.LOPEN_STATUS = R_Utility.R_GetStreamingContext("LOPEN_STATUS")
            loPar.LUSED_STATUS = R_Utility.R_GetStreamingContext("LUSED_STATUS")
            loPar.LEXPIRED_STATUS = R_Utility.R_GetStreamingContext("LEXPIRED_STATUS")
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            ' The back end receives the DTO fully filled, and its result alone decides whether a
            ' message is built.
            loRtnBFI00100 = loObj.getBookingInquiryList(loPar)
            ' A Nothing result skips chunking, so the method returns Nothing rather than an empty
            ' message. An empty but non-null list still goes through chunking.
            If loRtnBFI00100 IsNot Nothing Then
                ' The list becomes a List(Of Byte()) split by the shared CHUNK_SIZE, so a large
                ' result travels as several byte arrays instead of one.
                loStreamChunk = R_Utility.R_GetChunkData(Of BFI00100CommonDTO)((loRtnBFI00100), R_BackGlobalVar.CHUNK_SIZE)
                ' The query passes the chunks through unchanged as a sequence. The name given to
                ' the message is the operation's own name.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "getBookingInquiryList")
            End If
        Catch ex As Exception
            ' The exception is collected rather than rethrown here, which leaves the call below as
            ' the single exit for errors.
            loException.Add(ex)
        End Try

        ' This raises a service exception only when something was collected. Otherwise control
        ' falls through and returns either the message or Nothing.
        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' This follows the same path as getBookingInquiryList but is keyed by property, facility,
    ''' venue, year and month. CLANG_ID is not read here, so the DTO's language field keeps its
    ''' default.
    ''' </summary>
    Public Function getViewList4() As System.ServiceModel.Channels.Message Implements IBFI00100StreamingService.getViewList4
        Dim loException As New R_Exception
        Dim loObj As New BFI00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFI00100 As List(Of BFI00100CommonDTO)
        Dim loPar As New BFI00100DTO

        Try
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.CFACILITY_CODE = R_Utility.R_GetStreamingContext("CFACILITY_CODE")
            loPar.CVENUE_CODE = R_Utility.R_GetStreamingContext("CVENUE_CODE")
            loPar.CYEAR = R_Utility.R_GetStreamingContext("CYEAR")
            loPar.CMONTH = R_Utility.R_GetStreamingContext("CMONTH")
            loRtnBFI00100 = loObj.getViewList4(loPar)
            If loRtnBFI00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFI00100CommonDTO)((loRtnBFI00100), R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "getViewList4")
            End If
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Only the property and language keys are read, and the result goes through the same chunking
    ''' path as the other operations.
    ''' </summary>
    Public Function getCmbFacilityList4() As System.ServiceModel.Channels.Message Implements IBFI00100StreamingService.getCmbFacilityList4
        Dim loException As New R_Exception
        Dim loObj As New BFI00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFI00100 As List(Of BFI00100CommonDTO)
        Dim loPar As New BFI00100DTO

        Try
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtnBFI00100 = loObj.getCmbFacilityList4(loPar)
            If loRtnBFI00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFI00100CommonDTO)((loRtnBFI00100), R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "getCmbFacilityList4")
            End If
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Unlike getCmbFacilityList4, this operation also reads the facility code and passes it to the
    ''' back end along with property and language.
    ''' </summary>
    Public Function getCmbVenueList4() As System.ServiceModel.Channels.Message Implements IBFI00100StreamingService.getCmbVenueList4
        Dim loException As New R_Exception
        Dim loObj As New BFI00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFI00100 As List(Of BFI00100CommonDTO)
        Dim loPar As New BFI00100DTO

        Try
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.CFACILITY_CODE = R_Utility.R_GetStreamingContext("CFACILITY_CODE")
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtnBFI00100 = loObj.getCmbVenueList4(loPar)
            If loRtnBFI00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFI00100CommonDTO)((loRtnBFI00100), R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "getCmbVenueList4")
            End If
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' The result type differs from the other operations: the back end returns ComboBoxDTO rows, so
    ''' chunking is typed on ComboBoxDTO. The filter is company and user rather than property.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBFI00100StreamingService.GetCmbProperty
        Dim loException As New R_Exception
        Dim loObj As New BFI00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFI00100 As List(Of ComboBoxDTO)
        Dim loPar As New BFI00100DTO

        Try
            loPar.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loRtnBFI00100 = loObj.GetCmbProperty(loPar)
            If loRtnBFI00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of ComboBoxDTO)((loRtnBFI00100), R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "GetCmbProperty")
            End If
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
