' Serves BPR00100 email lookups by passing each request to a new BPR00100CLS and turning any
' exception into a service exception once the call has finished. The three record operations that
' IBPR00100Service requires have empty bodies, so only the two email methods reach the business
' layer.
Imports R_Common
Imports R_BackEnd
Imports BPR00100Back
Imports BPR00100Common


Public Class BPR00100Service
    Implements IBPR00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As BPR00100Back.BPR00100DTO) Implements IBPR00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As BPR00100Back.BPR00100DTO) As BPR00100Back.BPR00100DTO Implements IBPR00100Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(ByVal poEntity As BPR00100Back.BPR00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPR00100Back.BPR00100DTO Implements IBPR00100Service.Svc_R_Save

    End Function

    Public Function getEmailIdAndFormat(poParam As BPR00100DTO) As BPR00100DTO Implements IBPR00100Service.getEmailIdAndFormat
        Dim loEx As R_Exception
        Dim loCls As New BPR00100CLS
        ' Starts as an empty DTO and is replaced by the business result; if the call throws, the
        ' conversion below raises an error before this value is returned.
        Dim loRtn As New BPR00100DTO

        loEx = New R_Exception
        Try
            loRtn = loCls.getEmailIdAndFormat(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Takes a plain string instead of a DTO, unlike getEmailIdAndFormat.
    ''' </summary>
    Public Function getEmailFormat(poParam As String) As BPR00100DTO Implements IBPR00100Service.getEmailFormat
        Dim loEx As R_Exception
        Dim loCls As New BPR00100CLS
        Dim loRtn As New BPR00100DTO

        loEx = New R_Exception
        Try
            loRtn = loCls.getEmailFormat(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
