' Exposes ACM00103 record reads and saves as service endpoints, delegating each call to a new
' ACM00103CLS with the DTO as received. Any exception is collected into an R_Exception and checked
' once after the Try, before the back-end result is returned.
Imports R_BackEnd
Imports ACM00100Common
Imports ACM00100Back
Imports R_Common
Imports System.ServiceModel

Public Class ACM00103Service
    Implements IACM00103Service

    Public Sub Svc_R_Delete(poEntity As ACM00103DTO) Implements IACM00103Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As ACM00103DTO) As ACM00103DTO Implements IACM00103Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New ACM00103CLS()
        Dim loResult As ACM00103DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' If R_GetRecord threw, loResult is still Nothing at this point, and this check decides
        ' whether the collected error leaves the method.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As ACM00103DTO, poCRUDMode As R_Common.eCRUDMode) As ACM00103DTO Implements IACM00103Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New ACM00103CLS()
        Dim loResult As ACM00103DTO = Nothing
        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)

        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
