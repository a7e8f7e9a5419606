' Handles BFI00100 service calls by passing record reads and hint lookups to BFI00100Cls. Any
' exception is collected in an R_Exception and rethrown as a service exception once the Try ends.
Imports R_Common
Imports R_BackEnd
Partial Public Class BFI00100Service
    Implements IBFI00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As BFI00100Back.BFI00100DTO) Implements IBFI00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BFI00100Back.BFI00100DTO) As BFI00100Back.BFI00100DTO Implements IBFI00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim lo_Result As BFI00100Back.BFI00100DTO
        Dim loCls As New BFI00100Back.BFI00100Cls()

        ' Presetting Nothing keeps the return value defined on the path where R_GetRecord throws
        ' before assigning.
        lo_Result = Nothing

        Try
            lo_Result = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lo_Result
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BFI00100Back.BFI00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BFI00100Back.BFI00100DTO Implements IBFI00100Service.Svc_R_Save
        Return Nothing
    End Function

    ''' <summary>
    ''' The parameter is a full BFI00100DTO passed as-is to getHintInfo4. Its result is returned
    ''' once the error check has run.
    ''' </summary>
    Public Function getHintInfo4(pcProperty As BFI00100Back.BFI00100DTO) As BFI00100Back.BFI00100DTO Implements IBFI00100Service.getHintInfo4
        Dim lcExc As New R_Common.R_Exception
        Dim loRtn As BFI00100Back.BFI00100DTO = Nothing
        Dim loCls As New BFI00100Back.BFI00100CLS
        Try
            loRtn = loCls.getHintInfo4(pcProperty)

        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function
End Class
