Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFI00100Back

''' <summary>
''' Streaming contract: every operation takes no arguments, returns a raw Message and declares
''' R_ServiceExceptions, so failures reach the client as typed faults.
''' </summary>
<ServiceContract()>
Public Interface IBFI00100StreamingService

    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList4", ReplyAction:="getCmbFacilityList4")>
    Function getCmbFacilityList4() As Message

    <OperationContract(Action:="getCmbVenueList4", ReplyAction:="getCmbVenueList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVenueList4() As Message

    <OperationContract(Action:="getViewList4", ReplyAction:="getViewList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getViewList4() As Message

    <OperationContract(Action:="getBookingInquiryList", ReplyAction:="getBookingInquiryList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getBookingInquiryList() As Message



End Interface

''' <summary>
''' Every method here follows one pattern. It fetches a list, cuts it into CHUNK_SIZE pieces
''' with R_GetChunkData, and wraps the pieces in one Message. Any error is raised only after the
''' Try.
''' </summary>
Public Class BFI00100StreamingService : Implements IBFI00100StreamingService

    Public Function GetCmbProperty() As Channels.Message Implements IBFI00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim lotemp As OSI00200DTO()
        Dim lcls As New BFI00100Cls()
        Dim lR_Message As Channels.Message = Nothing

        ' This starting list is replaced by R_GetChunkData's result. The New only keeps the
        ' variable from being Nothing before the Try.
        Dim chunks As New List(Of Byte())

        Try
            ' Property data arrives as an OSI00200DTO array rather than a List, and it is
            ' chunked the same way as the lists below.
            lotemp = lcls.GetCmbProperty_PLAT()

            chunks = R_Utility.R_GetChunkData(lotemp, R_BackGlobalVar.CHUNK_SIZE)

            ' The name given to WriteToMessage equals the operation's Action string. Every
            ' method in this class keeps that pairing, so rename both together.
            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' If anything in the Try threw, this raises it, and lR_Message, still Nothing, is
        ' never returned.
        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function getCmbFacilityList4() As Message Implements IBFI00100StreamingService.getCmbFacilityList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFI00100ComboDTO)
        Dim loCls As New BFI00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbFacility As New List(Of Byte())

        Try
            loResult = loCls.getCmbFacilityList4()

            lcCmbFacility = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbFacility.AsEnumerable(), "getCmbFacilityList4")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    Public Function getCmbVenueList4() As Message Implements IBFI00100StreamingService.getCmbVenueList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFI00100ComboDTO)
        Dim loCls As New BFI00100Cls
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

    Public Function getViewList4() As Message Implements IBFI00100StreamingService.getViewList4
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFI00100SearchDTO)
        Dim loCls As New BFI00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            ' getViewList4 and getBookingInquiryList both yield BFI00100SearchDTO lists, but
            ' they call different back-end methods.
            loResult = loCls.getViewList4()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getViewList4")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

    Public Function getBookingInquiryList() As Message Implements IBFI00100StreamingService.getBookingInquiryList
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFI00100SearchDTO)
        Dim loCls As New BFI00100Cls
        Dim llMsg As Message = Nothing

        Dim lcCmbView As New List(Of Byte())

        Try
            loResult = loCls.getBookingInquiryList()

            lcCmbView = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            llMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcCmbView.AsEnumerable(), "getBookingInquiryList")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return llMsg
    End Function

End Class
