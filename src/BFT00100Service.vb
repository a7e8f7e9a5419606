' Implements the BFT00100 service contract as a thin wrapper. Three of its operations create a
' fresh BFT00100Cls per call and pass the received DTO to it. Any exception is gathered in an
' R_Exception and thrown as a service exception after the Try, so a failure never returns a
' result.
Imports BFT00100Back
Imports R_Common

Partial Public Class BFT00100Service
    Implements IBFT00100Service

    Public Sub Svc_R_Delete(poEntity As BFT00100DTO) Implements IBFT00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFT00100DTO) As BFT00100DTO Implements IBFT00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFT00100DTO
        Dim loCls As New BFT00100Cls()

        ' Assigning Nothing gives lo_Result a value on every path, including when R_GetRecord
        ' throws.
        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function Svc_R_Save(poEntity As BFT00100DTO, poCRUDMode As eCRUDMode) As BFT00100DTO Implements IBFT00100Service.Svc_R_Save

    End Function

    Public Function getHintInfo4(pcProperty As BFT00100DTO) As BFT00100DTO Implements IBFT00100Service.getHintInfo4
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim loResult As BFT00100DTO = Nothing

        Try
            ' The parameter name suggests a property, but it carries the whole DTO, which is
            ' passed on unchanged.
            loResult = loCls.getHintInfo4(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Sub doRapidCancel(poParam As BFT00100DTO) Implements IBFT00100Service.doRapidCancel
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()

        Try
            loCls.doRapidCancel(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' doRapidCancel returns no value, so a thrown service exception is the caller's only sign
        ' that the cancel failed.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
