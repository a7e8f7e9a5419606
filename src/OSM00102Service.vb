' Exposes single-record service operations for OSM00102 entities: delete, fetch, save in a given
' CRUD mode, and a server date-time lookup by company ID. Each method creates its own OSM00102CLS
' and forwards its arguments unchanged. Any exception is recorded in an R_Exception and passed to
' ConvertAndThrowToServiceExceptionIfErrors before returning, so nothing carries over between
' calls.
Imports OSM00100Back
Imports R_BackEnd
Imports R_Common
Imports OSM00100Common

Public Class OSM00102Service
    Implements IOSM00102Service

    Public Sub Svc_R_Delete(ByVal poEntity As OSM00102DTO) Implements IOSM00102Service.Svc_R_Delete
        Dim loException As New R_Exception
        Dim loCls As New OSM00102CLS()

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As OSM00102DTO) As OSM00102DTO Implements IOSM00102Service.Svc_R_GetRecord
        Dim loException As New R_Exception
        Dim loCls As New OSM00102CLS()
        Dim loResult As OSM00102DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' poCRUDMode is passed through untouched, so what each mode does is decided entirely by
    ''' OSM00102CLS.R_Save.
    ''' </summary>
    Public Function Svc_R_Save(ByVal poEntity As OSM00102DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As OSM00102DTO Implements IOSM00102Service.Svc_R_Save
        Dim loException As New R_Exception
        Dim loCls As New OSM00102CLS()
        Dim loResult As OSM00102DTO = Nothing

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' loResult is a DateTime value, so if the back-end call throws it keeps DateTime's default. It
    ''' is returned only if the conversion step does not throw.
    ''' </summary>
    Public Function getDateTimeServer(ByVal pcCompId As String) As DateTime Implements IOSM00102Service.getDateTimeServer
        Dim loException As New R_Exception
        Dim loCls As New OSM00102CLS()
        Dim loResult As DateTime

        Try
            loResult = loCls.getDateTimeServer(pcCompId)

        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult

    End Function

End Class
