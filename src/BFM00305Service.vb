' Serves delete, fetch, save and an add/edit check for BFM00305DTO records, passing each call to a
' new BFM00305CLS instance. Every method catches any exception from the back-end call, stores it
' in an R_Exception, and after the Try block calls ConvertAndThrowToServiceExceptionIfErrors so
' that a failure goes back to the caller through that object. The methods share no state, and none
' depends on another being called first.
Imports R_Common
Imports BFM00300Back

Partial Public Class BFM00305Service
    Implements IBFM00305Service
    Public Sub Svc_R_Delete(poEntity As BFM00305DTO) Implements IBFM00305Service.Svc_R_Delete
        Dim lcls As New BFM00305CLS
        Dim loEx As New R_Exception

        Try

            ' The DTO is passed through unchanged; this layer adds no checks of its own.
            lcls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call comes after the Try block, so an exception caught above is raised again
        ' through R_Exception and not swallowed.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BFM00305DTO) As BFM00305DTO Implements IBFM00305Service.Svc_R_GetRecord
        Dim lcls As New BFM00305CLS
        Dim loEx As New R_Exception
        Dim loResult As BFM00305DTO = Nothing

        Try
            ' loResult stays Nothing if R_GetRecord throws, because it was set to Nothing when
            ' declared.
            loResult = lcls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult

    End Function

    Public Function Svc_R_Save(poEntity As BFM00305DTO, poCRUDMode As R_Common.eCRUDMode) As BFM00305DTO Implements IBFM00305Service.Svc_R_Save
        Dim lcls As New BFM00305CLS
        Dim loEx As New R_Exception
        Dim loResult As BFM00305DTO = Nothing
        Try
            ' poCRUDMode is forwarded as given, so the back end decides whether this save is an
            ' add or an edit.
            loResult = lcls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult

    End Function

    Public Function cekEnabledAddEdit(poEntity As BFM00305DTO) As Boolean Implements IBFM00305Service.cekEnabledAddEdit
        Dim loEx As R_Exception
        Dim llResult As Boolean
        Dim loCls As BFM00305CLS

        loEx = New R_Exception
        loCls = New BFM00305CLS

        Try
            ' If the check throws, llResult keeps its Boolean default of False.
            llResult = loCls.cekEnabledAddEdit(poEntity)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return llResult
    End Function


End Class
