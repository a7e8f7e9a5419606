Imports R_Common
Imports R_BackEnd

Imports BCM00100Back
Imports System.ServiceModel

''' <summary>
''' Actions here start lowercase (getCmbProperty), unlike GetCmbProperty in other contracts.
''' Callers must match this exact string.
''' </summary>
<ServiceContract()>
Public Interface IBCM00100StreamingService
    <OperationContract(Action:="getCmbProperty", ReplyAction:="getCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbProperty() As Channels.Message

    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbPaymentType() As Channels.Message

End Interface

''' <summary>
''' Each method fetches its data, chunks it and wraps it inside the Try, then throws any
''' collected error before returning.
''' </summary>
Public Class BCM00100StreamingService : Implements IBCM00100StreamingService

    Public Function getCmbProperty() As Channels.Message Implements IBCM00100StreamingService.getCmbProperty
        Dim loEx As New R_Exception
        Dim lotemp As OSI00200DTO()
        Dim lcls As New BCM00100Cls
        Dim lR_Message As Channels.Message = Nothing

        Dim chunks As New List(Of Byte())

        Try
            lotemp = lcls.GetCmbProperty_PLAT()

            chunks = R_Utility.R_GetChunkData(lotemp, R_BackGlobalVar.CHUNK_SIZE)

            ' The message name keeps the lowercase spelling of the Action.
            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "getCmbProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function getCmbPaymentType() As Channels.Message Implements IBCM00100StreamingService.getCmbPaymentType
        Dim loEx As New R_Exception
        Dim lcls As New BCM00100Cls
        Dim lR_Message As Channels.Message = Nothing
        ' Payment types come as BCM00100DTOCmbTypeCode.
        Dim loRtn As List(Of BCM00100DTOCmbTypeCode)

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
