' Stand-in for the outside framework: the error collector, the fault detail and the CRUD modes the services use.
Namespace R_Common

    Public Enum eCRUDMode
        AddMode
        EditMode
    End Enum

    ''' <summary>The fault detail a service sends back: every collected error message.</summary>
    Public Class R_ServiceExceptions
        Public Property Messages As New List(Of String)
    End Class

    ''' <summary>Collects errors; a service turns them into one fault at its end.</summary>
    Public Class R_Exception
        Inherits Exception

        Private ReadOnly moMessages As New List(Of String)

        Public Sub Add(poEx As Exception)
            If TypeOf poEx Is R_Exception Then
                moMessages.AddRange(DirectCast(poEx, R_Exception).moMessages)
            Else
                moMessages.Add(poEx.Message)
            End If
        End Sub

        Public Overrides ReadOnly Property Message As String
            Get
                Return String.Join(Environment.NewLine, moMessages)
            End Get
        End Property

        Public Sub ThrowExceptionIfErrors()
            If moMessages.Count > 0 Then Throw Me
        End Sub

        Public Sub ConvertAndThrowToServiceExceptionIfErrors()
            If moMessages.Count > 0 Then
                Throw New FaultException(Of R_ServiceExceptions)(New R_ServiceExceptions With {.Messages = New List(Of String)(moMessages)}, Message)
            End If
        End Sub
    End Class

End Namespace
