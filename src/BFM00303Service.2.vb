Imports R_Common
Imports R_BackEnd

Imports BFM00300Back
Imports System.ServiceModel
Imports GSM02700Back

''' <summary>
''' Record contract for BFM00303DTO. It is served by the shared BFM00300Cls back-end class, not
''' by a class of its own.
''' </summary>
<ServiceContract()>
Public Interface IBFM00303Service
    Inherits R_IServicebase(Of BFM00303DTO)

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Sub doActiveProcess3(poParam As BFM00303DTO)

    <OperationContract>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkHasTransaction(poParam As BFM00303DTO) As Integer

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function defaultValueFreeFacility(cPropertyCode As String) As BFM00303DTO

End Interface

Public Class BFM00303Service
    Implements IBFM00303Service

    ''' <summary>
    ''' doActiveProcess3 returns nothing; a call succeeded only if no fault came back.
    ''' </summary>
    Public Sub doActiveProcess3(poParam As BFM00303DTO) Implements IBFM00303Service.doActiveProcess3
        Dim loEx As New R_Exception
        Dim loCls As New BFM00300cls

        Try
            loCls.doActiveProcess3(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00303DTO) As BFM00303DTO Implements IBFM00303Service.R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFM00303DTO
        ' VB names are not case-sensitive, so BFM00300cls here and BFM00300Cls below are the
        ' same type.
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

    Public Function checkHasTransaction(poParam As BFM00303DTO) As Integer Implements IBFM00303Service.checkHasTransaction
        Dim loEx As New R_Exception
        Dim liResult As New Integer
        Dim loCls As New BFM00300Cls()

        ' Assigning Nothing to an Integer gives 0. That 0 is never returned on failure,
        ' because the collected error is thrown first.
        liResult = Nothing

        Try
            liResult = loCls.checkHasTransaction(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return liResult
    End Function

    Public Function defaultValueFreeFacility(cPropertyCode As String) As BFM00303DTO Implements IBFM00303Service.defaultValueFreeFacility
        Dim loEx As New R_Exception
        Dim loCls As New BFM00300Cls
        ' This new DTO is discarded at once by the Nothing below. On failure the method throws
        ' instead of returning either value.
        Dim liResult As New BFM00303DTO

        liResult = Nothing

        Try
            liResult = loCls.defaultValueFreeFacility(cPropertyCode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return liResult
    End Function

End Class
