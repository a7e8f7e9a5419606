' WCF contract for GST0210 data: it inherits the generic base contract for GST0210DTO and adds two
' parameterless list operations, each of which can report failure as an R_ServiceExceptions fault.
Imports System.ServiceModel
Imports R_Common
Imports SAM01400Back
Imports R_BackEnd

<ServiceContract()>
Public Interface IGST0210Service
    Inherits R_IServicebase(Of GST0210DTO)

    ''' <summary>
    ''' The operation has no Action given, so WCF derives its action from the contract namespace,
    ''' the interface name and the method name; renaming the method changes what clients must send.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function svcGetCompanyExceptionList() As List(Of GST0210DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function svcGetCompanyList() As List(Of GST0210CompanyDTO)

End Interface
