Imports R_Common
Imports R_BackEnd

Imports BFI00100Back
Imports GSM02700Back
Imports System.ServiceModel

''' <summary>
''' Record contract for BFI00100DTO: the record read comes from the inherited R_IServicebase,
''' and the hint lookup is added here.
''' </summary>
<ServiceContract()>
Public Interface IBFI00100Service
    Inherits R_IServicebase(Of BFI00100DTO)

    <OperationContract>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getHintInfo4(pcProperty As BFI00100DTO) As BFI00100DTO
End Interface

''' <summary>
''' Each method creates a new BFI00100Cls, so no back-end state is shared between requests.
''' </summary>
Public Class BFI00100Service
    Implements IBFI00100Service

    Public Function Svc_R_GetRecord(poEntity As BFI00100DTO) As BFI00100DTO Implements IBFI00100Service.R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFI00100DTO
        Dim loCls As New BFI00100Cls()

        lo_Result = Nothing

        ' A failure is held in loEx and raised after the Try, so the caller gets a service
        ' fault rather than a partial result.
        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function getHintInfo4(pcProperty As BFI00100DTO) As BFI00100DTO Implements IBFI00100Service.getHintInfo4
        Dim loEx As New R_Exception
        Dim lo_Result As BFI00100DTO
        Dim loCls As New BFI00100Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.getHintInfo4(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function


End Class
