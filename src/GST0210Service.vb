Imports R_Common
Imports R_BackEnd
Imports SAM01400Back

''' <summary>
''' Serves GST0210 records and two lookup lists, creating a separate GST0210Cls for each operation
''' so nothing is shared between calls. Delete, fetch and save take a GST0210DTO as their key or
''' payload, while two operations with no parameters return the company exception list and the
''' company list. Any exception from the back-end call is added to an R_Exception inside the Catch
''' and passed on by ConvertAndThrowToServiceExceptionIfErrors once the Try block ends.
''' </summary>
Public Class GST0210Service
    Implements IGST0210Service

    Public Sub Svc_R_Delete(poEntity As SAM01400Back.GST0210DTO) Implements IGST0210Service.Svc_R_Delete
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0210Cls
            loObj.R_Delete(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As SAM01400Back.GST0210DTO) As SAM01400Back.GST0210DTO Implements IGST0210Service.Svc_R_GetRecord
        Dim loResult As GST0210DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0210Cls
            loResult = loObj.R_GetRecord(poEntity)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function Svc_R_Save(poEntity As SAM01400Back.GST0210DTO, poCRUDMode As R_Common.eCRUDMode) As SAM01400Back.GST0210DTO Implements IGST0210Service.Svc_R_Save
        Dim loResult As GST0210DTO
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0210Cls
            ' poCRUDMode goes to GST0210Cls.R_Save unchanged, so the add or edit choice is made
            ' there.
            loResult = loObj.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' With no argument, the returned list depends only on what fGetCompanyExceptionList reads for
    ''' itself.
    ''' </summary>
    Public Function svcGetCompanyExceptionList() As List(Of SAM01400Back.GST0210DTO) Implements IGST0210Service.svcGetCompanyExceptionList
        Dim loResult As List(Of SAM01400Back.GST0210DTO)
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0210Cls
            loResult = loObj.fGetCompanyExceptionList()
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        ' loResult has no starting value, so it holds a list here only if fGetCompanyExceptionList
        ' returned one.
        Return loResult
    End Function

    ''' <summary>
    ''' This operation returns GST0210CompanyDTO items, a different shape from the GST0210DTO
    ''' records used by the other operations.
    ''' </summary>
    Public Function svcGetCompanyList() As List(Of SAM01400Back.GST0210CompanyDTO) Implements IGST0210Service.svcGetCompanyList
        Dim loResult As List(Of SAM01400Back.GST0210CompanyDTO)
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0210Cls
            loResult = loObj.fGetCompanyList()
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
End Class
