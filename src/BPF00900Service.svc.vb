' Wraps the three BPF00900CLS validation and date operations as service calls. Each creates a
' fresh back-end object, forwards its DTO unchanged, collects any exception and rethrows it as a
' service exception before returning.
Imports R_Common

Public Class BPF00900Service
    Implements IBPF00900Service

    Function captainValidate(poParam As BPF00900Back.BPF00900DTO) As Integer Implements IBPF00900Service.captainValidate
        Dim loEx As New R_Exception
        Dim loCls As New BPF00900Back.BPF00900CLS
        Dim liResult As Integer

        Try
            liResult = loCls.captainValidate(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return liResult
    End Function

    Function RSP_GF_GET_ACTIVE_DATE(poParam As BPF00900Back.BPF00900DTO) As BPF00900Back.BPF00900DTO Implements IBPF00900Service.RSP_GF_GET_ACTIVE_DATE
        Dim loEx As New R_Exception
        Dim loCls As New BPF00900Back.BPF00900CLS
        ' The new DTO is always replaced by the back-end result; if that call fails, the throw
        ' below stops it from being returned.
        Dim loResult As New BPF00900Back.BPF00900DTO

        Try
            loResult = loCls.RSP_GF_GET_ACTIVE_DATE(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Returns nothing, so the client learns of success only by the absence of a fault.
    ''' </summary>
    Sub userValidate(poParam As BPF00900Back.BPF00900DTO) Implements IBPF00900Service.userValidate
        Dim loEx As New R_Exception
        Dim loCls As New BPF00900Back.BPF00900CLS

        Try
            loCls.userValidate(poParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

    End Sub


End Class
