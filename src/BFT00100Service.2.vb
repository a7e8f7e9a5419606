Imports R_Common
Imports R_BackEnd

Imports BFT00100Back
Imports System.ServiceModel
Imports GSM02700Back

''' <summary>
''' Booking transaction contract: a hint lookup, a rapid cancel and the inherited record read,
''' all keyed by the full BFT00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IBFT00100Service
    Inherits R_IServicebase(Of BFT00100DTO)

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getHintInfo4(pcProperty As BFT00100DTO) As BFT00100DTO

    ''' <summary>
    ''' doRapidCancel returns nothing. IsOneWay keeps its default, so the caller waits for the
    ''' reply and sees a fault on failure.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRapidCancel(poParam As BFT00100DTO)
End Interface

''' <summary>
''' Each method creates its own BFT00100Cls, so no state carries over between calls.
''' </summary>
Public Class BFT00100Service
    Implements IBFT00100Service
    Public Function getHintInfo4(pcProperty As BFT00100DTO) As BFT00100DTO Implements IBFT00100Service.getHintInfo4
        Dim loEx As New R_Exception
        Dim lo_Result As BFT00100DTO
        Dim loCls As New BFT00100Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.getHintInfo4(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

    Public Sub doRapidCancel(poParam As BFT00100DTO) Implements IBFT00100Service.doRapidCancel
        Dim loEx As New R_Exception

        Dim loCls As New BFT00100Cls()

        Try
            loCls.doRapidCancel(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        ' Any exception from the cancel surfaces here as a service fault after the Try.
        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFT00100DTO) As BFT00100DTO Implements IBFT00100Service.R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFT00100DTO
        Dim loCls As New BFT00100Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

End Class
