Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00300Back


<ServiceContract()>
Public Interface IBFM00304Service
    Inherits R_IServicebase(Of BFM00304DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getHintInfo4(pcProperty As BFM00304DTO) As BFM00304DTO

End Interface

''' <summary>
''' The record read is served by BFM00300Cls. Both the record read and the hint lookup take the
''' full BFM00304DTO as their key.
''' </summary>
Partial Public Class BFM00304Service
    Implements IBFM00304Service

    Public Function Svc_R_GetRecord(poEntity As BFM00304DTO) As BFM00304DTO Implements IBFM00304Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFM00304DTO
        Dim loCls As New BFM00300cls()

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
