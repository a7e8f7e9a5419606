' Forwards BCM00200 record reads and saves to a new BCM00200Cls on each call. Each call is wrapped
' so that failures are collected in an R_Exception and rethrown in service form once the Try ends.
Imports R_Common
Imports R_BackEnd
Public Class BCM00200Service
    Implements IBCM00200Service

    Public Sub Svc_R_Delete(ByVal poEntity As BCM00200Back.BCM00200DTO) Implements IBCM00200Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As BCM00200Back.BCM00200DTO) As BCM00200Back.BCM00200DTO Implements IBCM00200Service.Svc_R_GetRecord
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00200Back.BCM00200Cls
        ' The new DTO created here is replaced by the back-end result whenever R_GetRecord
        ' returns, so the caller receives the back end's object, not this one.
        Dim loReturn As New BCM00200Back.BCM00200DTO
        Try
            loReturn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BCM00200Back.BCM00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BCM00200Back.BCM00200DTO Implements IBCM00200Service.Svc_R_Save
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00200Back.BCM00200Cls
        Dim loReturn As New BCM00200Back.BCM00200DTO
        Try
            loReturn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function
End Class
