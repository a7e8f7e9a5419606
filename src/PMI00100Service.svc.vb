' Serves one image lookup: GetImageFromStorage hands the storage id to PMI00100CLS and returns its
' DTO. Any exception is held in an R_Exception and raised after the Try.
Imports R_BackEnd
Imports R_Common
Imports PMI00100Back


Public Class PMI00100Service
    Implements IPMI00100Service


    Function GetImageFromStorage(pcStorageId As String) As PMI00100DTO Implements IPMI00100Service.GetImageFromStorage
        Dim loEx As New R_Exception
        Dim loRtn As New PMI00100DTO
        Dim loCls As New PMI00100CLS()

        Try
            ' The business object's DTO replaces loRtn here. The New PMI00100DTO above remains
            ' only if this call throws.
            loRtn = loCls.GetImageFromStorage(pcStorageId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

#Region "CRUD"
    Public Sub Svc_R_Delete(poEntity As PMI00100DTO) Implements IPMI00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PMI00100DTO) As PMI00100DTO Implements IPMI00100Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As PMI00100DTO, poCRUDMode As eCRUDMode) As PMI00100DTO Implements IPMI00100Service.Svc_R_Save

    End Function
#End Region

End Class
