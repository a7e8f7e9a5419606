Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

Imports BFM00300Back

<ServiceContract()>
Public Interface IBFM00305Service
    Inherits R_IServicebase(Of BFM00305DTO)

    ''' <summary>
    ''' Returns a plain Boolean decided by BFM00300Cls for the given record.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function cekEnabledAddEdit(poEntity As BFM00305DTO) As Boolean

End Interface

''' <summary>
''' Uses the same shared BFM00300Cls back end as the BFM00303 and BFM00304 services.
''' </summary>
Public Class BFM00305Service
    Implements IBFM00305Service

    Public Function Svc_R_GetRecord(poEntity As BFM00305DTO) As BFM00305DTO Implements IBFM00305Service.R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFM00305DTO
        Dim loCls As New BFM00300Cls()

        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function cekEnabledAddEdit(poEntity As BFM00305DTO) As Boolean Implements IBFM00305Service.cekEnabledAddEdit
        Dim loEx As New R_Exception
        Dim lbResult As Boolean
        Dim loCls As New BFM00300Cls()

        ' Nothing for a Boolean is False. A failed call throws before this default could be
        ' returned.
        lbResult = Nothing

        Try
            lbResult = loCls.cekEnabledAddEdit(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lbResult
    End Function

End Class
