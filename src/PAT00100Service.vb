' Implements the service contract as thin pass-throughs. Every method creates a fresh PAT00100CLS,
' forwards its parameter unchanged to the back-end method of the same name, and returns that
' method's result. No fields are kept, so calls do not depend on one another. Each method records
' exceptions in an R_Exception and rethrows them as a service exception after the Try block, so a
' caller sees either the back-end result or a fault.
Imports R_BackEnd
Imports R_Common
Imports PAT00100BACK

Partial Public Class PAT00100Service
    Implements IPAT00100Service

    Public Sub Svc_R_Delete(ByVal poEntity As PAT00100Back.PAT00100DTO) Implements IPAT00100Service.Svc_R_Delete
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()

        Try
            ' The delete reports success only by returning without a fault; there is no result
            ' value to check.
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As PAT00100DTO) As PAT00100DTO Implements IPAT00100Service.Svc_R_GetRecord
        Dim loExc As New R_Exception
        Dim loCls As PAT00100Back.PAT00100CLS
        loCls = New PAT00100Back.PAT00100CLS()
        ' This starts as Nothing. Because the throw runs before Return, Nothing reaches the caller
        ' only when R_GetRecord itself returns Nothing.
        Dim loResult As PAT00100DTO = Nothing

        Try
            loResult = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function Svc_R_Save(ByVal poEntity As PAT00100DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As PAT00100DTO Implements IPAT00100Service.Svc_R_Save
        Dim loExc As New R_Exception
        Dim loCls As PAT00100Back.PAT00100CLS
        loCls = New PAT00100Back.PAT00100CLS()
        Dim loResult As PAT00100DTO = Nothing

        Try
            ' poCRUDMode is passed through unchanged. This layer does not branch on it, so any
            ' mode-specific handling lives in PAT00100CLS.R_Save.
            loResult = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Sub doUpdateRFID(ByVal poParam As PAT00100DTO) Implements IPAT00100Service.doUpdateRFID
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()
        Try
            ' Like the other Sub members, completion without a fault is the only signal that the
            ' back-end update finished.
            loCls.doUpdateRFID(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function getTermConditionParking(ByVal poParam As String) As String Implements IPAT00100Service.getTermConditionParking
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()

        ' The empty-string start is never returned on failure, since the error is rethrown first.
        ' On success, the back end's string is returned as is.
        Dim loRes As String = ""
        Try
            loRes = loCls.getTermConditionParking(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRes
    End Function

    Public Function getTotalParkingFee(ByVal poParam As PAT00100DTO) As PAT00100DTO Implements IPAT00100Service.getTotalParkingFee
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()

        Dim loRes As PAT00100DTO = Nothing
        Try
            loRes = loCls.getTotalParkingFee(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRes
    End Function

    Public Function getFreeParking(ByVal poParam As PAT00100DTO) As Boolean Implements IPAT00100Service.getFreeParking
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()

        ' loRes defaults to False, but a failing call throws before Return, so a False returned
        ' here always comes from getFreeParking itself.
        Dim loRes As Boolean
        Try
            loRes = loCls.getFreeParking(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRes
    End Function

    Public Function getNoofVehicle(ByVal poParam As PAT00100DTO) As PAT00100DTO Implements IPAT00100Service.getNoofVehicle
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()

        Dim loRes As PAT00100DTO = Nothing
        Try
            ' The returned DTO is whatever PAT00100CLS builds; poParam is not merged into it here.
            loRes = loCls.getNoofVehicle(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRes
    End Function

    Public Sub doReplacementPoliceNo(ByVal poParam As PAT00100DTO) Implements IPAT00100Service.doReplacementPoliceNo
        Dim loExc As New R_Exception
        Dim loCls As PAT00100CLS
        loCls = New PAT00100CLS()
        Try
            ' Same pass-through shape as doUpdateRFID: no return value, and any back-end exception
            ' reaches the caller as a service fault.
            loCls.doReplacementPoliceNo(poParam)
        Catch ex As Exception
            loExc.Add(ex)
        End Try
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

End Class
