' Partial class for BFM00304 that hands a BFM00304DTO to BFM00304CLS.getHintInfo4 and returns the
' DTO it produces. Any exception is collected in R_Exception and checked before returning.
Imports R_Common
Imports BFM00300BACK
Imports BFM00300COMMON

Partial Public Class BFM00304Service
    Implements IBFM00304Service

    Public Sub Svc_R_Delete(poEntity As BFM00304DTO) Implements IBFM00304Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_Save(poEntity As BFM00304DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00304DTO Implements IBFM00304Service.Svc_R_Save
    End Function

    ''' <summary>
    ''' pcProperty is a whole BFM00304DTO, passed unchanged to the back end.
    ''' </summary>
    Public Function getHintInfo4(pcProperty As BFM00304DTO) As BFM00304DTO Implements IBFM00304Service.getHintInfo4
        Dim loEx As New R_Exception
        Dim loCls As New BFM00304CLS()
        Dim loResult As BFM00304DTO = Nothing

        Try
            loResult = loCls.getHintInfo4(pcProperty)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
