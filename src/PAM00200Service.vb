' Handles PAM00200 record maintenance plus two extra actions, doActiveInactiveQuota and
' doAssignUnitType, all of which take a PAM00200DTO. Each operation builds a new PAM00200CLS and
' forwards the DTO to the method of the same name, or to the R_ counterpart for delete, get and
' save. Exceptions are collected in an R_Exception and raised after the try block, so no operation
' lets a raw back-end exception escape.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00200Back
Imports PAM00200Common

Public Class PAM00200Service
    Implements IPAM00200Service

    ''' <summary>
    ''' The action taken is decided inside PAM00200CLS from the DTO's contents. This wrapper adds no
    ''' checks of its own and returns nothing on success.
    ''' </summary>
    Public Sub doActiveInactiveQuota(poParam As PAM00200DTO) Implements IPAM00200Service.doActiveInactiveQuota
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS

        Try
            oCls.doActiveInactiveQuota(poParam)
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Like the action above, this passes the whole DTO through, so the caller must fill whatever
    ''' fields PAM00200CLS.doAssignUnitType reads.
    ''' </summary>
    Public Sub doAssignUnitType(poParam As PAM00200DTO) Implements IPAM00200Service.doAssignUnitType
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS

        Try
            oCls.doAssignUnitType(poParam)
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Sub Svc_R_Delete(poEntity As PAM00200DTO) Implements IPAM00200Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loDeleteData As New PAM00200CLS

        Try
            ' Delete returns nothing, so a failure is reported to the caller only by the exception
            ' raised after the try block.
            loDeleteData.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

    End Sub

    Public Function Svc_R_GetRecord(poEntity As PAM00200DTO) As PAM00200DTO Implements IPAM00200Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loRtn As PAM00200DTO = Nothing
        Dim loGetData As New PAM00200CLS

        Try
            loRtn = loGetData.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    Public Function Svc_R_Save(poEntity As PAM00200DTO, poCRUDMode As eCRUDMode) As PAM00200DTO Implements IPAM00200Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loRtn As PAM00200DTO = Nothing
        Dim loSaveData As New PAM00200CLS

        Try
            loRtn = loSaveData.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

End Class
