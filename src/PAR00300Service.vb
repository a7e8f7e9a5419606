' Returns streamed combobox lists and report rows. It reads filter values from the call's
' streaming context into a new PAR00300DTO, passes that DTO to the matching PAR00300CLS method,
' and returns the result as byte chunks of R_BackGlobalVar.CHUNK_SIZE inside a Message tagged with
' the operation name. The combobox operations form a chain of filters: getCmbBuilding takes a
' property, getCmbUnit adds a building, and getCmbTenant adds a unit. The client therefore has to
' place each earlier ID in the context before asking for the next list. Each call uses its own
' objects, and errors reach the client only as service exceptions.
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports PAR00300BACK
Imports PAR00300COMMON

Public Class PAR00300StreamingService
    Implements IPAR00300StreamingService

    Public Function GetCmbProperty() As Message Implements IPAR00300StreamingService.GetCmbProperty
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00300Back.PAR00300CLS
        loCls = New PAR00300Back.PAR00300CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00300Back.PAR00300DTO = New PAR00300Back.PAR00300DTO()

        Try
            ' The property list needs only company and user; it is the one list here that takes no
            ' property ID.
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.GetCmbProperty(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getReport() As Message Implements IPAR00300StreamingService.getReport
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00300Back.PAR00300CLS
        loCls = New PAR00300Back.PAR00300CLS()

        Dim loRtn As List(Of PAR00300CommonDTO)
        Dim loData As PAR00300Back.PAR00300DTO = New PAR00300Back.PAR00300DTO()

        Try
            ' The report reads ten context keys. Each LALL_ key is read alongside its matching
            ' building, unit or tenant ID, and both values go through unchanged. How an "all" flag
            ' and an ID combine is therefore decided inside PAR00300CLS.getReport.
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.LALL_BUILDING = R_Utility.R_GetStreamingContext("LALL_BUILDING")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.LALL_UNIT = R_Utility.R_GetStreamingContext("LALL_UNIT")
            loData.CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            loData.LALL_TENANT = R_Utility.R_GetStreamingContext("LALL_TENANT")
            loData.CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")
            ' The two dates are copied as read. This layer does not check their format or that the
            ' from date precedes the to date.
            loData.CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
            loData.CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
            ' This report, unlike the ones in PAR00100 and PAR00200, also passes CUSER_ID to the
            ' back end.
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.getReport(loData)

            ' A Nothing result yields a Nothing message, not an empty stream.
            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of PAR00300CommonDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getReport")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        ' Rethrows anything caught above before Return, so a failure never returns a half-built
        ' message.
        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getCmbBuilding() As Message Implements IPAR00300StreamingService.getCmbBuilding
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00300Back.PAR00300CLS
        loCls = New PAR00300Back.PAR00300CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00300Back.PAR00300DTO = New PAR00300Back.PAR00300DTO()

        Try
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            ' Buildings are narrowed by company and property. A missing CPROPERTY_ID in the
            ' context is passed on as whatever the context returns, with no check here.
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.getCmbBuilding(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getCmbBuilding")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getCmbTenant() As Message Implements IPAR00300StreamingService.getCmbTenant
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00300Back.PAR00300CLS
        loCls = New PAR00300Back.PAR00300CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00300Back.PAR00300DTO = New PAR00300Back.PAR00300DTO()

        Try
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            ' The tenant list uses the longest filter chain: company, property, building and unit.
            ' Example: to list tenants of one unit, the context must carry that unit's CUNIT_ID
            ' together with the CBUILDING_ID and CPROPERTY_ID it sits under.
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.getCmbTenant(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getCmbTenant")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

    Public Function getCmbUnit() As Message Implements IPAR00300StreamingService.getCmbUnit
        Dim lreturn As Message = Nothing
        Dim loExc As New R_Exception
        Dim loCls As PAR00300Back.PAR00300CLS
        loCls = New PAR00300Back.PAR00300CLS()

        Dim loRtn As List(Of ComboboxDTO)
        Dim loData As PAR00300Back.PAR00300DTO = New PAR00300Back.PAR00300DTO()

        Try
            ' Units sit between buildings and tenants in the chain, so this reads company,
            ' property and building but no unit ID.
            loData.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtn = loCls.getCmbUnit(loData)

            If loRtn IsNot Nothing Then
                Dim loResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackGlobalVar.CHUNK_SIZE)
                lreturn = R_StreamUtility(Of Byte()).WriteToMessage(loResult.AsEnumerable, "getCmbUnit")
            End If

        Catch ex As Exception
            loExc.Add(ex)
        End Try

        loExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lreturn
    End Function

End Class

Public Class PAR00300Service
    Implements IPAR00300Service

    Public Sub Svc_R_Delete(ByVal poEntity As PAR00300Back.PAR00300DTO) Implements IPAR00300Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_GetRecord(ByVal poEntity As PAR00300Back.PAR00300DTO) As PAR00300Back.PAR00300DTO Implements IPAR00300Service.Svc_R_GetRecord
    End Function

    Public Function Svc_R_Save(ByVal poEntity As PAR00300Back.PAR00300DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As PAR00300Back.PAR00300DTO Implements IPAR00300Service.Svc_R_Save
    End Function

End Class
