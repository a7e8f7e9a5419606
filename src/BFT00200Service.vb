' Exposes BFT00200DTO operations as service calls, each forwarding to a new BFT00200CLS instance.
' The operations are redraft, submit, reference-number lookup, and record delete, get and save.
' Exceptions are gathered in a local R_Exception and passed to
' ConvertAndThrowToServiceExceptionIfErrors after the Try block, so a value is returned only when
' that call returns.
Imports R_BackEnd
Imports R_Common
Imports BFT00200Back
Public Class BFT00200Service
    Implements IBFT00200Service

    ''' <summary>
    ''' Redraft and submit only delegate; no state of the record is checked here before the CLS
    ''' call.
    ''' </summary>
    Public Sub doRedraftProcess(poParam As BFT00200DTO) Implements IBFT00200Service.doRedraftProcess
        Dim loEx As New R_Exception
        Dim loCls As New BFT00200CLS
        Try
            loCls.doRedraftProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub doSubmitProcess(poParam As BFT00200DTO) Implements IBFT00200Service.doSubmitProcess
        Dim loEx As New R_Exception()
        Dim loCls As New BFT00200CLS()
        Try
            loCls.doSubmitProcess(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function getDefaultRefNo(poParam As BFT00200DTO) As String Implements IBFT00200Service.getDefaultRefNo
        Dim loEx As New R_Exception
        Dim loCls As New BFT00200CLS
        ' Starts empty, so a failed lookup leaves a defined string rather than Nothing.
        Dim lcResult As String = ""

        Try
            lcResult = loCls.getDefaultRefNo(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcResult
    End Function

    Public Sub Svc_R_Delete(poEntity As BFT00200DTO) Implements IBFT00200Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New BFT00200CLS

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFT00200DTO) As BFT00200DTO Implements IBFT00200Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New BFT00200CLS
        ' Declared without an initializer, so it holds Nothing when R_GetRecord throws; the Save
        ' method below follows the same rule.
        Dim loResult As BFT00200DTO

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function


    ''' <summary>
    ''' The CRUD mode is forwarded untouched, and no branching on it happens here.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFT00200DTO, poCRUDMode As R_Common.eCRUDMode) As BFT00200DTO Implements IBFT00200Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New BFT00200CLS
        Dim loResult As BFT00200DTO

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
