Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFT00100Back

''' <summary>
''' Streaming contract for bookings. Every operation is parameterless, and its Action,
''' ReplyAction and WriteToMessage name are the same string.
''' </summary>
<ServiceContract()>
Public Interface IBFT00100StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getBookingList", ReplyAction:="getBookingList")>
    Function getBookingList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList4", ReplyAction:="getCmbFacilityList4")>
    Function getCmbFacilityList4() As Message

    <OperationContract(Action:="getCmbVenueList4", ReplyAction:="getCmbVenueList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVenueList4() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getViewList4", ReplyAction:="getViewList4")>
    Function getViewList4() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getBookFacilityDetailList", ReplyAction:="getBookFacilityDetailList")>
    Function getBookFacilityDetailList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    Function getTenantList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getPaymentTypeList", ReplyAction:="getPaymentTypeList")>
    Function getPaymentTypeList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCurrentTimeList", ReplyAction:="getCurrentTimeList")>
    Function getCurrentTimeList() As Message
End Interface
''' <summary>
''' Every method builds its own BFT00100Cls, turns the returned list into CHUNK_SIZE pieces and
''' wraps them in one Message. No state survives between calls.
''' </summary>
Public Class BFT00100StreamingService : Implements IBFT00100StreamingService

    Public Function GetCmbProperty() As Channels.Message Implements IBFT00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        ' Property data arrives as an OSI00200DTO array, the only result in this class that is
        ' not a List.
        Dim lotemp As OSI00200DTO()
        Dim lcls As New BFT00100Cls()
        Dim lR_Message As Channels.Message = Nothing

        Dim chunks As New List(Of Byte())

        Try
            lotemp = lcls.GetCmbProperty_PLAT()

            ' Chunking runs inside the Try, so an error while chunking is reported as a fault
            ' the same way as an error while fetching.
            chunks = R_Utility.R_GetChunkData(lotemp, R_BackGlobalVar.CHUNK_SIZE)

            ' The message name repeats the operation's Action. Keep both in step when renaming
            ' either one.
            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Raises whatever was collected. Without this call the method would return Nothing and
        ' the error would be lost.
        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function getCmbFacilityList4() As Message Implements IBFT00100StreamingService.getCmbFacilityList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100ComboDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbFacility As New List(Of Byte())

        Try
            ' The facility and venue combos share BFT00100ComboDTO, so a client can read both
            ' results with one type.
            loResult = loCls.getCmbFacilityList4()

            lcCmbFacility = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbFacility.AsEnumerable(), "getCmbFacilityList4")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    Public Function getCmbVenueList4() As Message Implements IBFT00100StreamingService.getCmbVenueList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100ComboDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbVenue As New List(Of Byte())

        Try
            loResult = loCls.getCmbVenueList4()

            lcCmbVenue = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbVenue.AsEnumerable(), "getCmbVenueList4")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    ''' <summary>
    ''' getViewList4 and getBookingList both yield BFT00100SearchDTO lists from separate
    ''' back-end methods, so the same client type reads either result.
    ''' </summary>
    Public Function getViewList4() As Message Implements IBFT00100StreamingService.getViewList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100SearchDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getViewList4()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getViewList4")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    Public Function getBookingList() As Message Implements IBFT00100StreamingService.getBookingList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100SearchDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getBookingList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getBookingList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    ''' <summary>
    ''' getBookFacilityDetailList and getTenantList both stream BFT00100DetailDTO lists, so a
    ''' client deserializes both with the same type.
    ''' </summary>
    Public Function getBookFacilityDetailList() As Message Implements IBFT00100StreamingService.getBookFacilityDetailList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100DetailDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getBookFacilityDetailList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            ' Each method here builds the whole Message before the error check, so a partly
            ' built message is never returned.
            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getBookFacilityDetailList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    Public Function getTenantList() As Message Implements IBFT00100StreamingService.getTenantList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100DetailDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getTenantList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getTenantList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    ''' <summary>
    ''' Payment types travel as BFT00100PaymentGWDTO, chunked like every other list in this
    ''' class.
    ''' </summary>
    Public Function getPaymentTypeList() As Message Implements IBFT00100StreamingService.getPaymentTypeList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100PaymentGWDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getPaymentTypeList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getPaymentTypeList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    ''' <summary>
    ''' The current time result is a list of BFT00100CurrentTimeDTO, so the caller reads it
    ''' through the same chunked path as the other lists.
    ''' </summary>
    Public Function getCurrentTimeList() As Message Implements IBFT00100StreamingService.getCurrentTimeList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFT00100CurrentTimeDTO)
        Dim loCls As New BFT00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getCurrentTimeList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getCurrentTimeList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function
End Class
