' Passes day-off and main OSM00100 records between the service layer and the back-end classes for
' delete, fetch and save. Each method creates its own CLS instance, forwards the DTO unchanged,
' and catches any exception into an R_Exception. The collected errors are raised as a service
' fault after the Try block, so a caller gets either the back-end result or a fault.
Imports OSM00100Back
Imports R_BackEnd
Imports R_Common
Imports System.ServiceModel

Public Class OSM00100DayOffService
    Implements IOSM00100DayOffService

    Public Sub Svc_R_Delete(poEntity As OSM00100DayOffDTO) Implements IOSM00100DayOffService.Svc_R_Delete
        ' Delete returns nothing, so the caller learns of success only because the check below
        ' raises no fault.
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100DayOffCLS

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Placed after the Try so the raised fault is not caught by the Catch.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As OSM00100DayOffDTO) As OSM00100DayOffDTO Implements IOSM00100DayOffService.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100DayOffCLS
        Dim loRtn As OSM00100DayOffDTO = Nothing

        Try
            loRtn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function Svc_R_Save(poEntity As OSM00100DayOffDTO, poCRUDMode As eCRUDMode) As OSM00100DayOffDTO Implements IOSM00100DayOffService.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100DayOffCLS
        Dim loRtn As OSM00100DayOffDTO = Nothing

        Try
            ' The CRUD mode is passed straight through; this layer never inspects or changes it.
            loRtn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class

''' <summary>
''' Follows the same forward-and-collect pattern as the day-off service, using OSM00100DTO and
''' OSM00100CLS.
''' </summary>
Public Class OSM00100Service
    Implements IOSM00100Service

    Public Sub Svc_R_Delete(poEntity As OSM00100DTO) Implements IOSM00100Service.Svc_R_Delete
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100CLS

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As OSM00100DTO) As OSM00100DTO Implements IOSM00100Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100CLS
        Dim loRtn As OSM00100DTO = Nothing

        Try
            loRtn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function Svc_R_Save(poEntity As OSM00100DTO, poCRUDMode As eCRUDMode) As OSM00100DTO Implements IOSM00100Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New OSM00100CLS
        Dim loRtn As OSM00100DTO = Nothing

        Try
            loRtn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' If R_Save threw, this call throws, and loRtn, still Nothing, is never returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

End Class
