' Standalone WCF contract with two operations that take the same four string arguments: a company,
' a time range, a user and a program. One returns an integer count and the other returns nothing.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface ISAI00100Service
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCountHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String) As Integer

    ''' <summary>
    ''' This takes the same four arguments as GetCountHistory, which lets a caller check the count
    ''' for a filter before making the call.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub DeleteHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String)

End Interface
