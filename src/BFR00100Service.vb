' Implements the service contract with an empty DoWork.
Imports R_Common

Public Class BFR00100Service
    Implements IBFR00100Service
    Public Sub DoWork() Implements IBFR00100Service.DoWork

    End Sub
End Class
