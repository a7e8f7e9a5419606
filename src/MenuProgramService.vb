Imports R_Common
Imports R_BackEnd

Imports SAM01100Back
Imports System.ServiceModel

''' <summary>
''' Each method builds a new MenuProgramCls, makes one call on it, collects any exception in an
''' R_Exception, and converts it to a service fault only after the Try ends.
''' </summary>
Public Class MenuProgramService
    Implements IMenuProgramService

    Public Sub Svc_R_Delete(poEntity As SAM01100MenuProgramDTO) Implements IMenuProgramService.Svc_R_Delete
        Dim lcResult As R_Exception
        Dim loObj As MenuProgramCls

        ' Svc_R_Delete returns nothing, so a failure in R_Delete reaches the caller only through
        ' the conversion call below.
        lcResult = New R_Exception
        loObj = New MenuProgramCls
        Try
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        ' This is kept outside the Try; inside it, the thrown fault would be caught by the Catch
        ' and added back to lcResult.
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01100MenuProgramDTO) As SAM01100MenuProgramDTO Implements IMenuProgramService.Svc_R_GetRecord
        Dim lcResult As R_Exception
        Dim loObj As MenuProgramCls
        ' Starts as Nothing so that loResult is definitely assigned when R_GetRecord throws before
        ' returning.
        Dim loResult As SAM01100MenuProgramDTO = Nothing
        lcResult = New R_Exception
        loObj = New MenuProgramCls
        Try
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' poCRUDMode is handed to R_Save unchanged; this wrapper never inspects the mode.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As SAM01100MenuProgramDTO, poCRUDMode As R_Common.eCRUDMode) As SAM01100MenuProgramDTO Implements IMenuProgramService.Svc_R_Save
        Dim lcResult As R_Exception
        Dim loObj As MenuProgramCls
        Dim loResult As SAM01100MenuProgramDTO = Nothing

        lcResult = New R_Exception
        loObj = New MenuProgramCls
        Try
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Same wrapper shape as Svc_R_Delete, forwarding the whole DTO to
    ''' MenuProgramCls.saveButtonAccess.
    ''' </summary>
    Public Sub saveButtonAccess(poParam As SAM01100MenuProgramDTO) Implements IMenuProgramService.saveButtonAccess
        Dim lcResult As R_Exception
        Dim loObj As MenuProgramCls

        lcResult = New R_Exception
        loObj = New MenuProgramCls
        Try
            loObj.saveButtonAccess(poParam)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Differs from saveButtonAccess only in the MenuProgramCls method it calls.
    ''' </summary>
    Public Sub saveGeneralAccess(poParam As SAM01100MenuProgramDTO) Implements IMenuProgramService.saveGeneralAccess
        Dim lcResult As R_Exception
        Dim loObj As MenuProgramCls

        lcResult = New R_Exception
        loObj = New MenuProgramCls
        Try
            loObj.saveGeneralAccess(poParam)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub
End Class
