Imports R_Common
Imports R_BackEnd
Imports SAM01400Back

''' <summary>
''' Each method creates its GST0220Cls inside the Try, so even a failure while constructing it is
''' collected and raised as a fault after the Try.
''' </summary>
Public Class GST0220Service
    Implements IGST0220Service

    Public Sub Svc_R_Delete(poEntity As SAM01400Back.GST0220DTO) Implements IGST0220Service.Svc_R_Delete
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0220Cls
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01400Back.GST0220DTO) As SAM01400Back.GST0220DTO Implements IGST0220Service.Svc_R_GetRecord
        ' Assigned only by a successful R_GetRecord; a failure raises before the return, so the
        ' return is never reached without it.
        Dim loResult As GST0220DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0220Cls
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As SAM01400Back.GST0220DTO, poCRUDMode As R_Common.eCRUDMode) As SAM01400Back.GST0220DTO Implements IGST0220Service.Svc_R_Save
        Dim loResult As GST0220DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0220Cls
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Takes no argument, so the exception list is not filtered by anything from the caller, and it
    ''' returns a plain List in one reply instead of a streamed Message.
    ''' </summary>
    Public Function svcGetUserExceptionList() As List(Of SAM01400Back.GST0220DTO) Implements IGST0220Service.svcGetUserExceptionList
        Dim loResult As List(Of SAM01400Back.GST0220DTO)
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0220Cls
            loResult = loObj.fGetUserExceptionList()
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Like the exception list, it has no parameter and returns every GST0220UserDTO row in a
    ''' single reply.
    ''' </summary>
    Public Function svcGetUserList() As List(Of SAM01400Back.GST0220UserDTO) Implements IGST0220Service.svcGetUserList
        Dim loResult As List(Of SAM01400Back.GST0220UserDTO)
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0220Cls
            loResult = loObj.fGetUserList()
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
