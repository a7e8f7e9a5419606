' Exposes BFM00100 record and setting operations as a service. Each operation creates a new
' BFM00100CLS, forwards its arguments unchanged and returns the back end's answer. Exceptions are
' gathered in an R_Exception and raised as a service exception after the Try block, so a failure
' reaches the caller as a fault rather than as the variable's initial value.
Imports R_Common
Imports BFM00100Back
Imports System.ServiceModel

Public Class BFM00100Service
    Implements IBFM00100Service

    Public Sub Svc_R_Delete(poEntity As BFM00100DTO) Implements IBFM00100Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00100DTO) As BFM00100DTO Implements IBFM00100Service.Svc_R_GetRecord
        Dim loException As New R_Exception
        Dim loObj As New BFM00100CLS()
        Dim loRtn As BFM00100DTO = Nothing

        Try
            loRtn = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' poCRUDMode is passed through as given, so the back end alone decides between add and edit.
    ''' The DTO the back end returns, not poEntity, goes back to the caller.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFM00100DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00100DTO Implements IBFM00100Service.Svc_R_Save
        Dim loException As New R_Exception
        Dim loObj As New BFM00100CLS()
        Dim loRtn As BFM00100DTO = Nothing

        Try
            loRtn = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' loRtn is assigned on every call that does not throw, so 0 is returned only when the back end
    ''' itself returns 0.
    ''' </summary>
    Public Function getDefaultLastBookTimeTerritory(poParam As String) As Integer Implements IBFM00100Service.getDefaultLastBookTimeTerritory
        Dim loRtn As Integer
        Dim loException As New R_Exception

        Dim loObj As New BFM00100Back.BFM00100CLS
        Try
            loRtn = loObj.getDefaultLastBookTimeTerritory(poParam)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' The property code goes to the back end unchanged, and any handling of empty or null input
    ''' happens there.
    ''' </summary>
    Public Function checkMaxChooseSlotTime(cPropertyCode As String) As Integer Implements IBFM00100Service.checkMaxChooseSlotTime
        Dim loException As New R_Exception
        Dim loObj As New BFM00100Back.BFM00100CLS
        Dim loRtn As Integer
        Try
            loRtn = loObj.checkMaxChooseSlotTime(cPropertyCode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Like checkMaxChooseSlotTime, this passes the code straight through and returns the back
    ''' end's Integer as is.
    ''' </summary>
    Public Function checkMaxBookingEachTenant(cPropertyCode As String) As Integer Implements IBFM00100Service.checkMaxBookingEachTenant
        Dim loException As New R_Exception
        Dim loObj As New BFM00100Back.BFM00100CLS
        Dim loRtn As Integer
        Try
            loRtn = loObj.checkMaxBookingEachTenant(cPropertyCode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function
End Class
