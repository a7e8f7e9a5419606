' Stand-in for the outside framework's licence server: there is no licence server here, so every check is refused.
Imports R_Common

Namespace R_Common

    <ServiceContract()>
    Public Interface IR_LicenseActivationService

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function Svc_R_CheckActivation(poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function Svc_R_CheckLicense(poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult

    End Interface

    Public Class R_LicenseActivationDTO
    End Class

    Public Class R_LicenseActivationResult
    End Class

End Namespace

Namespace R_BackEnd

    Public Class R_LicenseActivationBack

        Public Function fCheckActivation(poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult
            Throw New Exception("Activation refused: no licence server is available.")
        End Function

        Public Function fCheckLicense(poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult
            Throw New Exception("Licence refused: no licence server is available.")
        End Function

    End Class

End Namespace
