' Streams the parking module's lookup lists and parking detail rows to the client, with one
' operation per list. Each operation builds a PAT00100DTO request from named values in the
' streaming context and asks a new PAT00100CLS for the list. It turns that list into byte chunks
' and wraps them in a WCF Message labelled with the operation's name. Calls share no state, since
' every call creates its own R_Exception collector, business object and request. Errors anywhere
' in the Try are collected and raised only after it, as a service exception.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PAT00100Common
Imports PAT00100Back

Public Class PAT00100StreamingService
    Implements IPAT00100StreamingService

#Region "Combo Box"
    ''' <summary>
    ''' Only company and user are read from the context here, so every other field of the request
    ''' keeps its default for the property lookup.
    ''' </summary>
    Function GetCmbProperty() As ServiceModel.Channels.Message Implements IPAT00100StreamingService.GetCmbProperty
        ' Holds any exception thrown inside the Try, so it can be raised once after the Catch
        ' instead of escaping partway through.
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of ComboboxDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                ' A failing context read lands in the same Catch as a failing query, so the
                ' business call below is skipped and nothing is streamed.
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            End With

            ' An empty list is not Nothing, so it still passes the check below and yields a
            ' message. Only Nothing leaves loResult as Nothing, and the caller then gets Nothing
            ' with no error.
            larrEntity = loCls.GetCmbProperty(loRequest)
            If larrEntity IsNot Nothing Then
                ' The entities become a List(Of Byte()) through R_GetChunkData sized by
                ' R_BackGlobalVar.CHUNK_SIZE. WriteToMessage then streams those arrays under the
                ' label given as its second argument.
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call stays outside the Try because a throw inside it would be caught by the same
        ' Catch and fed back into loEx. It converts whatever loEx collected into a service
        ' exception.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region

#Region "Bottom Detail"
    ''' <summary>
    ''' Reads property, unit, vehicle type and user. Company is not set on this request, unlike in
    ''' GetCmbProperty.
    ''' </summary>
    Public Function getParkingList() As System.ServiceModel.Channels.Message Implements IPAT00100StreamingService.getParkingList
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of PAT00100CommonDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
                .CVEHICLE_TYPE = R_Utility.R_GetStreamingContext("CVEHICLE_TYPE")
                .CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            End With

            ' Follows the same null and chunking path as GetCmbProperty. The stream label
            ' "getParkingList" is a literal, so renaming the method does not change it.
            larrEntity = loCls.getParkingList(loRequest)
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getParkingList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region


#Region "Tenant Combobox"
    ''' <summary>
    ''' The tenant lookup is narrowed by property and unit, and the vehicle-type key is not read
    ''' here.
    ''' </summary>
    Public Function getCmbTenant() As System.ServiceModel.Channels.Message Implements IPAT00100StreamingService.getCmbTenant
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of PAT00100CommonDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
                .CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            End With

            larrEntity = loCls.getCmbTenant(loRequest)
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getCmbTenant")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

#End Region

#Region "Unit Combobox"
    ''' <summary>
    ''' The unit lookup reads only property and user from the context.
    ''' </summary>
    Public Function getCmbUnit() As System.ServiceModel.Channels.Message Implements IPAT00100StreamingService.getCmbUnit
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of PAT00100CommonDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            End With

            larrEntity = loCls.getCmbUnit(loRequest)
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getCmbUnit")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

#End Region

#Region "Vehicle Type Combobox"
    ''' <summary>
    ''' Returns ComboboxDTO items like GetCmbProperty, while the parking, tenant and unit lists use
    ''' PAT00100CommonDTO. Both kinds go through the same chunking.
    ''' </summary>
    Public Function getCmbVehicleType() As System.ServiceModel.Channels.Message Implements IPAT00100StreamingService.getCmbVehicleType
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of ComboboxDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            End With

            larrEntity = loCls.getCmbVehicleType(loRequest)
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getCmbVehicleType")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region

#Region "Parking Period Combobox"
    ''' <summary>
    ''' This is the only operation here that reads CTENANT_ID, and it reads four keys but not
    ''' CUSER_ID. The request's user field therefore keeps its default.
    ''' </summary>
    Public Function getParkingPeriodList() As System.ServiceModel.Channels.Message Implements IPAT00100StreamingService.getParkingPeriodList
        Dim loEx As New R_Exception
        Dim loCls As New PAT00100CLS()
        Dim larrEntity As List(Of ComboboxDTO)
        Dim larrResult As List(Of Byte())

        Dim loResult As ServiceModel.Channels.Message = Nothing
        Dim loRequest As New PAT00100DTO

        Try
            With loRequest
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CVEHICLE_TYPE = R_Utility.R_GetStreamingContext("CVEHICLE_TYPE")
                .CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")
                .CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            End With

            ' Property, vehicle type, tenant and unit travel together in one request, so a change
            ' to any of them on the client needs a new call to refresh the period list.
            larrEntity = loCls.getParkingPeriodList(loRequest)
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getParkingPeriodList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function
#End Region
End Class
