Imports R_Common
Imports R_BackEnd
Imports SAM01400Back

''' <summary>
''' Calls GST0230Cls.sSetPasswordExpired with no input and no result, adding any exception to an
''' R_Exception that is raised through ConvertAndThrowToServiceExceptionIfErrors afterwards.
''' </summary>
Public Class GST0230Service
    Implements IGST0230Service

    Public Sub sSetPasswordExpired() Implements IGST0230Service.sSetPasswordExpired
        Dim lcResult As New R_Exception
        Try
            Dim loObj As New GST0230Cls
            loObj.sSetPasswordExpired()
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
