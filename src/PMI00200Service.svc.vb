' Answers image lookups: GetImageFromStorage passes the storage id to PMI00200CLS and returns its
' DTO. Any exception is held in an R_Exception and raised after the Try, so it is not caught a
' second time.
Imports R_BackEnd
Imports R_Common
Imports PMI00200Back

Public Class PMI00200Service
    Implements IPMI00200Service

    Function GetImageFromStorage(pcStorageId As String) As PMI00200DTO Implements IPMI00200Service.GetImageFromStorage
        Dim loEx As New R_Exception
        Dim loRtn As New PMI00200DTO
        Dim loCls As New PMI00200CLS()

        Try
            ' loRtn is overwritten by the business object's DTO. The New PMI00200DTO above stays
            ' only if this call throws.
            loRtn = loCls.GetImageFromStorage(pcStorageId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

#Region "CRUD"
    Public Sub Svc_R_Delete(poEntity As PMI00200DTO) Implements IPMI00200Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PMI00200DTO) As PMI00200DTO Implements IPMI00200Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As PMI00200DTO, poCRUDMode As eCRUDMode) As PMI00200DTO Implements IPMI00200Service.Svc_R_Save

    End Function
#End Region

End Class
