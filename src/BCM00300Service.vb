Imports R_Common
Imports R_BackEnd
''' <summary>
''' Each call creates its own BCM00300CLS and R_Exception, so no state is kept between service
''' calls.
''' </summary>
Public Class BCM00300Service
    Implements IBCM00300Service

    Public Sub Svc_R_Delete(ByVal poEntity As BCM00300Back.BCM00300DTO) Implements IBCM00300Service.Svc_R_Delete

    End Sub

    ''' <summary>
    ''' Wraps BCM00300CLS.R_GetRecord. An exception is raised after the Try instead of a Nothing
    ''' result being returned.
    ''' </summary>
    Public Function Svc_R_GetRecord(ByVal poEntity As BCM00300Back.BCM00300DTO) As BCM00300Back.BCM00300DTO Implements IBCM00300Service.Svc_R_GetRecord
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00300Back.BCM00300CLS
        Dim loReturn As BCM00300Back.BCM00300DTO = Nothing
        Try
            loReturn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            ' The exception is collected rather than rethrown, so control always reaches the
            ' conversion call below.
            lcExc.Add(ex)
        End Try
        ' Raises any collected error as a service exception; when none was collected, the record
        ' from R_GetRecord is returned.
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function Svc_R_Save(ByVal poEntity As BCM00300Back.BCM00300DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BCM00300Back.BCM00300DTO Implements IBCM00300Service.Svc_R_Save
        ' Follows the same collect-then-convert pattern as Svc_R_GetRecord, with its own local
        ' exception collector.
        Dim lcExc As New R_Common.R_Exception
        Dim loCls As New BCM00300Back.BCM00300CLS
        Dim loReturn As BCM00300Back.BCM00300DTO = Nothing
        Try
            ' The CRUD mode reaches R_Save unchanged.
            loReturn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        ' If R_Save failed, loReturn is still Nothing, and this call raises the collected error
        ' instead of letting Nothing be returned.
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function
End Class
