Imports System.ServiceModel
Imports R_Common

<ServiceContract()>
Public Interface ISAM01600Service

    ''' <summary>
    ''' A two-way Sub, so nothing is returned but failures come back as faults.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub CheckCompany(poParam As SAM01600Back.ParameterDTO)

End Interface
