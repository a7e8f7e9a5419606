' Exposes ACM00100 record reads and saves, plus two combo-box lookups, as service endpoints, each
' creating a fresh ACM00100CLS per call. Record calls hand the incoming DTO straight to the
' back-end class and return whatever DTO it gives back. The streaming lookups build their
' parameter DTO from values in the streaming context and return the resulting list as chunked byte
' arrays inside a Message. Exceptions are caught into an R_Exception and checked once after each
' Try.
Imports R_BackEnd
Imports ACM00100Common
Imports ACM00100Back
Imports R_Common
Imports System.ServiceModel

Public Class ACM00100Service
    Implements IACM00100Service

    Public Sub Svc_R_Delete(poEntity As ACM00100DTO) Implements IACM00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As ACM00100DTO) As ACM00100DTO Implements IACM00100Service.Svc_R_GetRecord
        ' Exceptions from the back-end call are added here instead of propagating, so the check
        ' after the Try is the single point where errors leave the method.
        Dim loEx As New R_Exception
        Dim loCls As New ACM00100CLS()
        Dim loResult As ACM00100DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As ACM00100DTO, poCRUDMode As R_Common.eCRUDMode) As ACM00100DTO Implements IACM00100Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New ACM00100CLS()
        Dim loResult As ACM00100DTO = Nothing
        Try

            ' The mode is passed through unchanged, and the caller receives the DTO returned by
            ' R_Save rather than poEntity.
            loResult = loCls.R_Save(poEntity, poCRUDMode)

        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class

Partial Public Class ACM00100StreamingService
    Implements IACM00100StreamingService

    Public Function GetCmbProperty() As ServiceModel.Channels.Message Implements IACM00100StreamingService.GetCmbProperty
        Dim loEx As R_Exception = New R_Exception()
        Dim loCls As ACM00100CLS = New ACM00100CLS()
        Dim loResultStream As List(Of Byte()) = Nothing
        Dim loReturn As ServiceModel.Channels.Message = Nothing
        Dim loRtn As List(Of ComboBoxDTO)
        Dim loPar As ACM00100DTO = New ACM00100DTO

        Try
            ' Company and user come from the streaming context rather than from a parameter, so
            ' the client must set both keys in that context before calling.
            loPar.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loPar.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loRtn = loCls.GetCmbProperty(loPar)

            ' When the lookup yields Nothing, no message is built and the method returns Nothing
            ' instead of an empty stream.
            If loRtn IsNot Nothing Then

                ' The list is split into byte-array chunks of R_BackGlobalVar.CHUNK_SIZE, and
                ' those chunks are written into a Message tagged with the method name.
                loResultStream = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loResultStream.AsEnumerable(), "GetCmbProperty")

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function getCmbPaymentType() As ServiceModel.Channels.Message Implements IACM00100StreamingService.getCmbPaymentType
        Dim loEx As R_Exception = New R_Exception()
        Dim loCls As ACM00100CLS = New ACM00100CLS()
        Dim loResultStream As List(Of Byte()) = Nothing
        Dim loReturn As ServiceModel.Channels.Message = Nothing
        Dim loRtn As List(Of ComboBoxDTO)
        Dim loPar As ACM00100DTO = New ACM00100DTO

        Try
            ' Unlike GetCmbProperty, only the language id is read from the context, so company and
            ' user stay unset on the parameter DTO.
            loPar.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            loRtn = loCls.getCmbPaymentType(loPar)

            If loRtn IsNot Nothing Then

                loResultStream = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loResultStream.AsEnumerable(), "getCmbPaymentType")

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

End Class
