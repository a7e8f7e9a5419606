' Exposes ACM00102 record reads and saves as service endpoints, each creating a fresh ACM00102CLS
' and handing it the incoming DTO unchanged. Exceptions from the back-end class are added to an
' R_Exception, which is checked once after the Try before the result is returned.
Imports R_BackEnd
Imports ACM00100Common
Imports ACM00100Back
Imports R_Common
Imports System.ServiceModel

Public Class ACM00102Service
    Implements IACM00102Service

    Public Sub Svc_R_Delete(poEntity As ACM00102DTO) Implements IACM00102Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As ACM00102DTO) As ACM00102DTO Implements IACM00102Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New ACM00102CLS()
        Dim loResult As ACM00102DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As ACM00102DTO, poCRUDMode As R_Common.eCRUDMode) As ACM00102DTO Implements IACM00102Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New ACM00102CLS()
        Dim loResult As ACM00102DTO = Nothing
        Try
            ' The caller receives the DTO returned by R_Save, not poEntity, so any changes the
            ' back-end class makes reach the client.
            loResult = loCls.R_Save(poEntity, poCRUDMode)

        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
