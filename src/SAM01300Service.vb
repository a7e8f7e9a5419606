Imports R_Common
Imports R_BackEnd
Imports SAM01300Back


''' <summary>
''' Provides delete for SAM01300DTO records by passing the entity to SAM01300Cls.R_Delete. Any
''' exception from that call is added to an R_Exception and raised through
''' ConvertAndThrowToServiceExceptionIfErrors after the Try block.
''' </summary>
Public Class SAM01300Service
    Implements ISAM01300Service

    Public Sub Svc_R_Delete(poEntity As SAM01300Back.SAM01300DTO) Implements ISAM01300Service.Svc_R_Delete
        Dim lcResult As R_Exception
        Dim loCls As SAM01300Cls

        lcResult = New R_Exception
        ' The back-end object is built before the Try, so an exception from its constructor is not
        ' collected and leaves the method directly.
        loCls = New SAM01300Cls()
        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try

        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01300Back.SAM01300DTO) As SAM01300Back.SAM01300DTO Implements ISAM01300Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As SAM01300Back.SAM01300DTO, poCRUDMode As R_Common.eCRUDMode) As SAM01300Back.SAM01300DTO Implements ISAM01300Service.Svc_R_Save

    End Function
End Class
