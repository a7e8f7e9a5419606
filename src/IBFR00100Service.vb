' Contract with one parameterless DoWork operation that returns nothing and declares no fault.
Imports System.ServiceModel

<ServiceContract()>
Public Interface IBFR00100Service

    <OperationContract()>
    Sub DoWork()

End Interface
