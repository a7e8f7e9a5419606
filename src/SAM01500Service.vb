Imports R_Common
Imports R_BackEnd
Imports SAM01500Back

''' <summary>
''' Provides delete for SAM01500DTO records by handing the entity to SAM01500Cls.R_Delete. An
''' exception from that call is added to an R_Exception and raised through
''' ConvertAndThrowToServiceExceptionIfErrors once the Try block ends.
''' </summary>
Public Class SAM01500Service
    Implements ISAM01500Service

    Public Sub Svc_R_Delete(poEntity As SAM01500Back.SAM01500DTO) Implements ISAM01500Service.Svc_R_Delete
        Dim lcResult As R_Exception
        Dim loCls As SAM01500Cls

        lcResult = New R_Exception
        ' This object is created outside the Try, so a constructor failure skips the R_Exception
        ' collector and propagates as it is.
        loCls = New SAM01500Cls
        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try

        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01500Back.SAM01500DTO) As SAM01500Back.SAM01500DTO Implements ISAM01500Service.Svc_R_GetRecord

    End Function

    Public Function Svc_R_Save(poEntity As SAM01500Back.SAM01500DTO, poCRUDMode As R_Common.eCRUDMode) As SAM01500Back.SAM01500DTO Implements ISAM01500Service.Svc_R_Save

    End Function

End Class
