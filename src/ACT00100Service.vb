' Exposes ACT00100 record and price operations by handing each call to a new ACT00100CLS instance.
' Each implemented method runs the back-end call inside Try and adds any exception to an
' R_Exception. It then calls ConvertAndThrowToServiceExceptionIfErrors before returning, so a
' failure reaches the client in service form rather than as the raw exception.
Imports R_Common
Imports R_BackEnd
Public Class ACT00100Service
    Implements IACT00100Service

    ''' <summary>
    ''' The property identifier goes unchanged to the back-end price lookup, and the DTO it returns
    ''' is passed back as-is.
    ''' </summary>
    Public Function getPriceFromSystemParam(ByVal pcProperty As String) As ACT00100Back.ACT00100DTO Implements IACT00100Service.getPriceFromSystemParam
        Dim lcExc As New R_Common.R_Exception
        Dim loData As ACT00100Back.ACT00100DTO = Nothing
        Dim loCls As New ACT00100Back.ACT00100CLS

        Try
            loData = loCls.getPriceFromSystemParam(pcProperty)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        ' Runs after the Try so that a caught exception is rethrown in service form. When nothing
        ' was collected, loData holds the back-end result.
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loData
    End Function

    Public Sub Svc_R_Delete(ByVal poEntity As ACT00100Back.ACT00100DTO) Implements IACT00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As ACT00100Back.ACT00100DTO) As ACT00100Back.ACT00100DTO Implements IACT00100Service.Svc_R_GetRecord
        Dim lcExc As New R_Common.R_Exception
        Dim loData As ACT00100Back.ACT00100DTO = Nothing
        Dim loCls As New ACT00100Back.ACT00100CLS

        Try
            loData = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loData
    End Function

    ''' <summary>
    ''' poCRUDMode is forwarded unchanged, so the back-end class decides from it how the entity is
    ''' saved.
    ''' </summary>
    Public Function Svc_R_Save(ByVal poEntity As ACT00100Back.ACT00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As ACT00100Back.ACT00100DTO Implements IACT00100Service.Svc_R_Save
        Dim lcExc As New R_Common.R_Exception
        Dim loData As ACT00100Back.ACT00100DTO = Nothing
        Dim loCls As New ACT00100Back.ACT00100CLS

        Try
            loData = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loData
    End Function

End Class
