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
''' Also backed by BFM00300Cls. Both the record read and the hint lookup take the full
''' BFM00304DTO as their key.
''' </summary>
Public Class BFM00304Service
    Implements IBFM00304Service

    Public Function Svc_R_GetRecord(poEntity As BFM00304DTO) As BFM00304DTO Implements IBFM00304Service.R_GetRecord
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

    ''' <summary>
    ''' The parameter is named pcProperty but is a whole BFM00304DTO. It is handed to the back
    ''' end as received, and the back end's result is returned.
    ''' </summary>
    Public Function getHintInfo4(pcProperty As BFM00304DTO) As BFM00304DTO Implements IBFM00304Service.getHintInfo4
        Dim loEx As New R_Exception
        Dim lo_Result As BFM00304DTO
        Dim loCls As New BFM00300Cls()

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
