Imports R_Common
Imports R_BackEnd

Imports SAM01200Back
Imports System.ServiceModel

''' <summary>
''' Exposes delete, fetch and save for UserMenuDTO records by delegating to a UserMenuCls created
''' for each call. The back-end object is built before each Try, so only the record operation itself
''' is guarded. Any exception it raises is added to an R_Exception and passed to
''' ConvertAndThrowToServiceExceptionIfErrors before a value is returned.
''' </summary>
Public Class UserMenuService
    Implements IUserMenuService

    Public Sub Svc_R_Delete(poEntity As UserMenuDTO) Implements IUserMenuService.Svc_R_Delete
        Dim lcResult As R_Exception
        Dim loObj As UserMenuCls

        lcResult = New R_Exception
        loObj = New UserMenuCls
        Try
            loObj.R_Delete(poEntity)

        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As UserMenuDTO) As UserMenuDTO Implements IUserMenuService.Svc_R_GetRecord
        Dim lcResult As R_Exception
        Dim loObj As UserMenuCls
        ' Starting at Nothing gives the result a defined value even on the path where R_GetRecord
        ' threw and was caught.
        Dim loResult As UserMenuDTO = Nothing
        lcResult = New R_Exception
        loObj = New UserMenuCls
        Try
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As UserMenuDTO, poCRUDMode As R_Common.eCRUDMode) As UserMenuDTO Implements IUserMenuService.Svc_R_Save
        Dim lcResult As R_Exception
        Dim loObj As UserMenuCls
        Dim loResult As UserMenuDTO = Nothing

        lcResult = New R_Exception
        loObj = New UserMenuCls
        Try
            ' poCRUDMode reaches UserMenuCls.R_Save unchanged, so that class decides how an add
            ' differs from an edit.
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try

        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
