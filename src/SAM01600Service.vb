Imports R_Common
Imports R_BackEnd
Imports SAM01600Back


''' <summary>
''' Runs SAM01600Cls.CheckCompany on the given ParameterDTO and returns nothing, so a failure
''' reaches the caller only as the exception collected in R_Exception and raised after the Try
''' block.
''' </summary>
Public Class SAM01600Service
    Implements ISAM01600Service

    Public Sub CheckCompany(poParam As SAM01600Back.ParameterDTO) Implements ISAM01600Service.CheckCompany
        Dim lcResult As R_Exception
        Dim loObject As SAM01600Cls

        lcResult = New R_Exception()

        Try
            loObject = New SAM01600Cls()
            loObject.CheckCompany(poParam)
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
