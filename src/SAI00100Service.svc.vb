' Passes history count and delete requests for a company, time range, user and program to a new
' SAI00100Cls on each call.
Imports R_BackEnd
Imports R_Common
Imports SAI00100Back
Imports SAI00100Common

Public Class SAI00100Service
    Implements ISAI00100Service

    Public Function GetCountHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String) As Integer Implements ISAI00100Service.GetCountHistory
        Dim loRtn As Integer
        Dim loEx As New R_Exception
        Dim loCls As New SAI00100Cls

        Try
            loRtn = loCls.GetCountHistory(pcCompanyId, pcTimeRange, pcUserId, pcProgram)
        Catch ex As Exception
            ' The exception is added to loEx rather than rethrown, so it can only leave the method
            ' through the call after the Try block.
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Sub DeleteHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String) Implements ISAI00100Service.DeleteHistory
        Dim loEx As New R_Exception
        Dim loCls As New SAI00100Cls

        Try
            loCls.DeleteHistory(pcCompanyId, pcTimeRange, pcUserId, pcProgram)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' DeleteHistory returns nothing, so this call is the only way a failure reaches the
        ' caller.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub
End Class
