Imports PMR00100Back
Imports PMR00100Common
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Every member fulfils the IPMR00100Service contract without calling any back-end code, so callers
''' get no data or side effects from this class.
''' </summary>
Public Class PMR00100Service
    Implements IPMR00100Service


    ''' <summary>
    ''' The entity argument is never read, so passing Nothing raises no error here.
    ''' </summary>
    Public Sub Svc_R_Delete(poEntity As PMR00100DTO) Implements IPMR00100Service.Svc_R_Delete

    End Sub

    ''' <summary>
    ''' Svc_R_GetRecord and Svc_R_Save always return Nothing, and Svc_R_Delete does nothing.
    ''' </summary>
    Public Function Svc_R_GetRecord(poEntity As PMR00100DTO) As PMR00100DTO Implements IPMR00100Service.Svc_R_GetRecord
        Return Nothing
    End Function

    ''' <summary>
    ''' Neither the entity nor poCRUDMode changes the outcome, so add and edit requests are handled
    ''' the same way.
    ''' </summary>
    Public Function Svc_R_Save(poEntity As PMR00100DTO, poCRUDMode As eCRUDMode) As PMR00100DTO Implements IPMR00100Service.Svc_R_Save
        Return Nothing
    End Function
End Class
