' Wraps BFM00300CLS as a service covering record maintenance, status and icon updates, and two
' lookups. Each operation creates its own back-end object and forwards its argument unchanged. Any
' exception is collected in an R_Exception and raised as a service exception after the Try block.
' The Sub operations return nothing, so a caller knows they succeeded only because no fault came
' back.
Imports R_Common
Imports BFM00300Back
Imports System.ServiceModel
Imports BFM00300Common

Public Class BFM00300Service
    Implements IBFM00300Service

    ''' <summary>
    ''' The whole DTO goes to the back end, and which of its fields drive the activation is decided
    ''' there.
    ''' </summary>
    Public Sub doActiveProcess(poParam As BFM00300DTO) Implements IBFM00300Service.doActiveProcess
        Dim loException As New R_Exception

        Dim loObj As New BFM00300Back.BFM00300CLS()
        Try
            loObj.doActiveProcess(poParam)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' The percentage is returned exactly as the back end gives it, with no rounding or range check
    ''' in this layer.
    ''' </summary>
    Public Function getDefaultVATPercentage(pcProperty As String) As Decimal Implements IBFM00300Service.getDefaultVATPercentage
        Dim loException As New R_Exception
        Dim loObj As New BFM00300Back.BFM00300CLS
        Dim llRtn As Decimal

        Try
            llRtn = loObj.getDefaultVATPercentage(pcProperty)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return llRtn
    End Function

    Public Sub Svc_R_Delete(poEntity As BFM00300DTO) Implements IBFM00300Service.Svc_R_Delete
        Dim loException As New R_Exception
        Dim loObj As New BFM00300CLS()

        Try
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00300DTO) As BFM00300DTO Implements IBFM00300Service.Svc_R_GetRecord
        Dim loException As New R_Exception
        Dim loObj As New BFM00300CLS
        Dim loRtn As BFM00300DTO = Nothing

        Try
            loRtn = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' poCRUDMode passes through untouched, so add versus edit is decided in BFM00300CLS. The
    ''' caller gets the back end's returned DTO, not poEntity.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFM00300DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00300DTO Implements IBFM00300Service.Svc_R_Save
        Dim loException As New R_Exception
        Dim loObj As New BFM00300CLS()
        Dim loRtn As BFM00300DTO = Nothing

        Try
            loRtn = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' Like doActiveProcess, this hands over the full DTO and reports success only by raising no
    ''' fault.
    ''' </summary>
    Public Sub doUpdateIconCode(poParam As BFM00300DTO) Implements IBFM00300Service.doUpdateIconCode
        Dim loException As New R_Exception

        Dim loObj As New BFM00300Back.BFM00300CLS()
        Try
            loObj.doUpdateIconCode(poParam)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' pcProperty is a BFM00300DTO despite its name. It reaches the back end with no field
    ''' changed.
    ''' </summary>
    Public Function checkRebookingFacility(pcProperty As BFM00300DTO) As Integer Implements IBFM00300Service.checkRebookingFacility
        Dim loException As New R_Exception
        Dim loObj As New BFM00300Back.BFM00300CLS()
        Dim llRtn As Integer
        Try
            ' The Integer comes back as the back end gives it. 0 is returned only when the back
            ' end returns 0, because an exception ends in a fault instead.
            llRtn = loObj.checkRebookingFacility(pcProperty)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return llRtn
    End Function
End Class
