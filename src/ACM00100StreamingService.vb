Imports R_Common
Imports R_BackEnd

Imports ACM00100Back
Imports System.ServiceModel

''' <summary>
''' Combo data for properties and payment types. Both operations take no arguments and stream a
''' Message.
''' </summary>
<ServiceContract()>
Public Interface IACM00100StreamingService
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <OperationContract(Action:="getCmbPaymentType", ReplyAction:="getCmbPaymentType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbPaymentType() As Channels.Message


End Interface


''' <summary>
''' Both methods build the Message inside the Try and throw collected errors before returning,
''' so a failure never reaches the return statement.
''' </summary>
Public Class ACM00100StreamingService : Implements IACM00100StreamingService

    Public Function GetCmbProperty() As Channels.Message Implements IACM00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim lotemp As OSI00200DTO()
        Dim lcls As New ACM00100Cls
        Dim lR_Message As Channels.Message = Nothing

        Dim chunks As New List(Of Byte())

        Try
            lotemp = lcls.GetCmbProperty_PLAT()

            chunks = R_Utility.R_GetChunkData(lotemp, R_BackGlobalVar.CHUNK_SIZE)

            ' The WriteToMessage name equals the Action string.
            lR_Message = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable, "GetCmbProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lR_Message
    End Function

    Public Function getCmbPaymentType() As Channels.Message Implements IACM00100StreamingService.getCmbPaymentType
        Dim loEx As New R_Exception
        Dim lcls As New ACM00100Cls
        Dim lR_Message As Channels.Message = Nothing
        ' Payment types come from the back end as ACM00100DTOCmbTypeCode and are chunked like
        ' the property array.
        Dim loRtn As List(Of ACM00100DTOCmbTypeCode)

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
