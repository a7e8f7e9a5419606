' Service endpoint for BCM00100 records that sends record fetches and saves to a new BCM00100CLS
' on each call. Each operation adds any exception from the back-end call to an R_Exception, and
' ConvertAndThrowToServiceExceptionIfErrors raises it after the Try instead of letting it escape
' directly.
Imports R_Common
Imports R_BackEnd
Public Class BCM00100Service
    Implements IBCM00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As BCM00100Back.BCM00100DTO) Implements IBCM00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BCM00100Back.BCM00100DTO) As BCM00100Back.BCM00100DTO Implements IBCM00100Service.Svc_R_GetRecord
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00100Back.BCM00100CLS
        Dim loReturn As BCM00100Back.BCM00100DTO = Nothing
        Try
            loReturn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BCM00100Back.BCM00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BCM00100Back.BCM00100DTO Implements IBCM00100Service.Svc_R_Save
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00100Back.BCM00100CLS
        Dim loReturn As BCM00100Back.BCM00100DTO = Nothing
        Try
            ' The CRUD mode passes through unchanged, and the back-end class uses it to decide how
            ' the entity is saved.
            loReturn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function
End Class
