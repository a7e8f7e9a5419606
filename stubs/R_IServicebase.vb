' Stand-in for the outside framework: the record contract every record service inherits.
Imports R_Common

Namespace R_BackEnd

    <ServiceContract()>
    Public Interface R_IServicebase(Of T)

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function Svc_R_GetRecord(poEntity As T) As T

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function Svc_R_Save(poEntity As T, poCRUDMode As eCRUDMode) As T

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Sub Svc_R_Delete(poEntity As T)

    End Interface

    Public Class R_BackGlobalVar
        Public Const CHUNK_SIZE As Integer = 32768
    End Class

End Namespace
