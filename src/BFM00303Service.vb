' Partial class serving BFM00303 records. Alongside delete, get-record and save, it forwards an
' activation step, a transaction check and a default-value lookup, creating a fresh BFM00303CLS
' for every call. All methods share one shape: exceptions are caught into an R_Exception, and
' ConvertAndThrowToServiceExceptionIfErrors runs once the Try ends, before any value is returned.
Imports R_Common
Imports BFM00300BACK
Imports BFM00300COMMON

Partial Public Class BFM00303Service
    Implements IBFM00303Service

    ''' <summary>
    ''' Has no return value, so the caller learns of a failure only through the error check after
    ''' the Try block.
    ''' </summary>
    Public Sub doActiveProcess3(poParam As BFM00303DTO) Implements IBFM00303Service.doActiveProcess3
        Dim loEx As New R_Exception
        Dim loCls As New BFM00303CLS()

        Try
            loCls.doActiveProcess3(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

    End Sub

    Public Sub Svc_R_Delete(poEntity As BFM00303DTO) Implements IBFM00303Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New BFM00303CLS()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' llResult is an Integer that starts at 0 and is assigned only when checkHasTransaction
    ''' returns normally; the back end's count or flag is passed on without interpretation.
    ''' </summary>
    Public Function checkHasTransaction(poParam As BFM00303DTO) As Integer Implements IBFM00303Service.checkHasTransaction
        Dim loEx As New R_Exception
        Dim loCls As New BFM00303CLS()
        Dim llResult As Integer

        Try
            llResult = loCls.checkHasTransaction(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return llResult
    End Function

    ''' <summary>
    ''' Takes a bare property code string instead of a DTO and returns the DTO the back end builds;
    ''' loResult stays Nothing if the lookup throws.
    ''' </summary>
    Public Function defaultValueFreeFacility(cPropertyCode As String) As BFM00303DTO Implements IBFM00303Service.defaultValueFreeFacility
        Dim loCls As New BFM00303CLS()
        Dim loResult As BFM00303DTO = Nothing
        Dim loEx As New R_Exception

        Try
            loResult = loCls.defaultValueFreeFacility(cPropertyCode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Same pattern as the BFM00302 get-record call, using BFM00303CLS and BFM00303DTO.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As BFM00303DTO) As BFM00303DTO Implements IBFM00303Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New BFM00303CLS()
        Dim loResult As BFM00303DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' The CRUD mode goes to R_Save untouched, with no branching on it in this method.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As BFM00303DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00303DTO Implements IBFM00303Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New BFM00303CLS()
        Dim loResult As BFM00303DTO = Nothing

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
