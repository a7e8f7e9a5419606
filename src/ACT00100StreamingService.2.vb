Imports R_Common
Imports R_BackEnd

Imports ACT00100Back
Imports System.ServiceModel

''' <summary>
''' This file also declares IACT00100Service, a record contract. Its extra operation returns an
''' ACT00100DTO for a property code string.
''' </summary>
<ServiceContract()>
Public Interface IACT00100Service
    Inherits R_IServicebase(Of ACT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getPriceFromSystemParam(pcProperty As String) As ACT00100DTO

End Interface

''' <summary>
''' Streaming combos for property, tenant, replacement card number and payment type, all
''' parameterless.
''' </summary>
<ServiceContract()>
Public Interface IACT00100StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbTenant", ReplyAction:="GetCmbTenant")>
    Function GetCmbTenant() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbReplacementCardNo", ReplyAction:="GetCmbReplacementCardNo")>
    Function GetCmbReplacementCardNo() As Channels.Message

    ''' <summary>
    ''' This Action starts lowercase while the others here start with Get. Action matching is
    ''' exact, so callers must use this spelling.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    Function getCmbPaymentType() As Channels.Message

End Interface

''' <summary>
''' Every method creates its own ACT00100Cls, so no state is shared between calls.
''' </summary>
Public Class ACT00100StreamingService : Implements IACT00100StreamingService

    Public Function GetCmbProperty() As Channels.Message Implements IACT00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim lotemp As OSI00200DTO()
        Dim lcls As New ACT00100Cls()
        Dim lR_Message As Channels.Message = Nothing

        Dim chunks As New List(Of Byte())

        Try
            lotemp = lcls.GetCmbProperty_PLAT()

            chunks = R_Utility.R_GetChunkData(lotemp, R_BackGlobalVar.CHUNK_SIZE)

            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function GetCmbTenant() As Channels.Message Implements IACT00100StreamingService.GetCmbTenant
        Dim loEx As New R_Exception
        Dim lcls As New ACT00100Cls()
        Dim lR_Message As Channels.Message = Nothing
        ' The tenant and replacement card combos both use ACT001CombinedCmbDTO, so a client
        ' reads both with one type.
        Dim loRtn As List(Of ACT001CombinedCmbDTO)

        Dim chunks As New List(Of Byte())

        Try

            loRtn = lcls.GetCmbTenant()

            chunks = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)

            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbTenant")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Any collected error is thrown here, so a failed call ends in a fault, never a
        ' Nothing reply.
        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function GetCmbReplacementCardNo() As Channels.Message Implements IACT00100StreamingService.GetCmbReplacementCardNo
        Dim loEx As New R_Exception
        Dim lcls As New ACT00100Cls()
        Dim lR_Message As Channels.Message = Nothing
        Dim loRtn As List(Of ACT001CombinedCmbDTO)

        Dim chunks As New List(Of Byte())

        Try

            loRtn = lcls.GetCmbReplacementCardNo()

            chunks = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)

            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbReplacementCardNo")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lR_Message

    End Function

    Public Function getCmbPaymentType() As Channels.Message Implements IACT00100StreamingService.getCmbPaymentType
        Dim loEx As New R_Exception
        Dim lcls As New ACT00100Cls()
        Dim lR_Message As Channels.Message = Nothing
        ' Payment types use ACT00100PaymentTypeDTO, a different type from the combined combo
        ' lists above.
        Dim loRtn As List(Of ACT00100PaymentTypeDTO)

        Dim chunks As New List(Of Byte())

        Try
            loRtn = lcls.getCmbPaymentType()

            chunks = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)

            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "getCmbPaymentType")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

End Class
