' Provides fetch and save for OSM00103 records by forwarding each entity to a new OSM00103CLS. Any
' exception goes through an R_Exception that is converted after the Try block. Svc_R_Delete has an
' empty body and does nothing.
Imports OSM00100Back
Imports R_BackEnd
Imports R_Common
Imports OSM00100Common

Public Class OSM00103Service
    Implements IOSM00103Service

    Public Sub Svc_R_Delete(ByVal poEntity As OSM00103DTO) Implements IOSM00103Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As OSM00103DTO) As OSM00103DTO Implements IOSM00103Service.Svc_R_GetRecord
        Dim loException As New R_Exception
        Dim loCls As New OSM00103CLS()
        Dim loResult As OSM00103DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' The returned DTO is whatever R_Save produces for the given mode. It is Nothing when the save
    ''' throws and the conversion step does not raise.
    ''' </summary>
    Public Function Svc_R_Save(ByVal poEntity As OSM00103DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As OSM00103DTO Implements IOSM00103Service.Svc_R_Save
        Dim loException As New R_Exception
        Dim loCls As New OSM00103CLS()
        Dim loResult As OSM00103DTO = Nothing

        Try
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
