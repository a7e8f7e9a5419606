Imports R_Common
Imports R_BackEnd

Imports MyProfileBack
Imports System.ServiceModel

''' <summary>
''' Every operation follows one pattern: a new MyProfileCls, a single call inside the Try, and
''' exceptions gathered in an R_Exception and converted to a service fault after the Try.
''' </summary>
Public Class MyProfileService
    Implements IMyProfileService

    Public Sub Svc_R_Delete(poEntity As MyProfileDTO) Implements IMyProfileService.Svc_R_Delete
        Dim lcResult As R_Exception
        Dim loObj As MyProfileCls

        lcResult = New R_Exception
        loObj = New MyProfileCls
        Try
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        ' Outside the Try, so the fault it throws escapes instead of being caught again.
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As MyProfileDTO) As MyProfileDTO Implements IMyProfileService.Svc_R_GetRecord
        Dim lcResult As R_Exception
        Dim loObj As MyProfileCls
        ' Nothing until R_GetRecord returns; it stays Nothing if that call throws.
        Dim loResult As MyProfileDTO = Nothing
        lcResult = New R_Exception
        loObj = New MyProfileCls
        Try
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' poCRUDMode goes to MyProfileCls.R_Save untouched, and the record it returns is what the
    ''' client gets.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As MyProfileDTO, poCRUDMode As R_Common.eCRUDMode) As MyProfileDTO Implements IMyProfileService.Svc_R_Save
        Dim lcResult As R_Exception
        Dim loObj As MyProfileCls
        Dim loResult As MyProfileDTO = Nothing

        lcResult = New R_Exception
        loObj = New MyProfileCls
        Try
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Keyed by a bare user id string rather than a MyProfileDTO, and it answers with a SliceDTO.
    ''' </summary>
    Public Function GetImage(pcUserId As String) As SliceDTO Implements IMyProfileService.GetImage
        Dim lcResult As R_Exception
        Dim loObj As MyProfileCls
        ' Initialised to Nothing so that every path through the Try leaves it assigned.
        Dim loResult As SliceDTO = Nothing

        lcResult = New R_Exception
        loObj = New MyProfileCls
        Try
            loResult = loObj.GetImage(pcUserId)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
