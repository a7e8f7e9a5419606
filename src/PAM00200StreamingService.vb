' Streams six lists, all from PAM00200CLS. Each argument-less operation reads keys from the
' streaming context into a fresh PAM00200DTO and calls the same-named back-end method. It then
' chunks the list by CHUNK_SIZE and writes the chunks into a WCF Message labelled with the
' operation name. Keys differ by operation: GetCmbProperty reads company and user; getQuotaList
' and getCmbVehicleType read property and user; the other three also read CQUOTA_ID. A Nothing
' list returns a Nothing message, and exceptions are raised after the try block.
Imports R_Common
Imports R_BackEnd
Imports PAM00200Back
Imports PAM00200Common
Imports System.ServiceModel

Public Class PAM00200StreamingService
    Implements IPAM00200StreamingService

    ''' <summary>
    ''' The caller must put CQUOTA_ID into the streaming context alongside property and user before
    ''' invoking this operation. The result is PAM00200CommonDTO rows rather than combo entries.
    ''' </summary>
    Public Function getAvailableUnitTypeList() As Channels.Message Implements IPAM00200StreamingService.getAvailableUnitTypeList
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of PAM00200CommonDTO)
        Dim lcProperty As String
        Dim lcQuota As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            ' The context value reaches the back end as read, with no default.
            lcProperty = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            lcQuota = R_Utility.R_GetStreamingContext(Of String)("CQUOTA_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CPROPERTY_ID = lcProperty
            loParam.CQUOTA_ID = lcQuota
            loParam.CUSER_ID = lcUser

            loRtn = oCls.getAvailableUnitTypeList(loParam)
            ' When the back end returns Nothing, neither chunking nor message writing runs and the
            ' caller receives a Nothing Message rather than an empty stream.
            If loRtn IsNot Nothing Then
                ' R_GetChunkData turns the rows into byte-array chunks sized by CHUNK_SIZE; every
                ' operation in this class uses that same size.
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00200CommonDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                ' The label string is this operation's own name, and each method here passes its
                ' own, so a copied method needs the string changed to match.
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getAvailableUnitTypeList")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        ' If the back end threw, loResult is still Nothing at this point; this call, placed after
        ' the try, is where the collected errors become a service exception.
        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' This is the only operation here keyed by company rather than property. It sets CCOMPANY_ID
    ''' and CUSER_ID and does not set CPROPERTY_ID or CQUOTA_ID.
    ''' </summary>
    Public Function GetCmbProperty() As Channels.Message Implements IPAM00200StreamingService.GetCmbProperty
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of ComboboxDTO)
        Dim lcCompId As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            lcCompId = R_Utility.R_GetStreamingContext(Of String)("CCOMPANY_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CCOMPANY_ID = lcCompId
            loParam.CUSER_ID = lcUser

            loRtn = oCls.GetCmbProperty(loParam)
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "GetCmbProperty")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Follows the same flow as GetCmbProperty but is scoped by property: CPROPERTY_ID and CUSER_ID
    ''' go into the DTO, and ComboboxDTO entries come back in chunks.
    ''' </summary>
    Public Function getCmbVehicleType() As Channels.Message Implements IPAM00200StreamingService.getCmbVehicleType
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of ComboboxDTO)
        Dim lcProperty As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            lcProperty = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CPROPERTY_ID = lcProperty
            loParam.CUSER_ID = lcUser

            loRtn = oCls.getCmbVehicleType(loParam)
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getCmbVehicleType")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Lists PAM00200CommonDTO rows for one property. No quota key is read here, unlike the three
    ''' quota-scoped lists in this class.
    ''' </summary>
    Public Function getQuotaList() As Channels.Message Implements IPAM00200StreamingService.getQuotaList
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of PAM00200CommonDTO)
        Dim lcProperty As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            lcProperty = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CPROPERTY_ID = lcProperty
            loParam.CUSER_ID = lcUser

            loRtn = oCls.getQuotaList(loParam)
            ' A Nothing list skips chunking, so the method returns a Nothing Message unless an
            ' exception was collected.
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00200CommonDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getQuotaList")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Takes the same three context keys as getAvailableUnitTypeList. The two operations differ
    ''' only in the back-end method called and the message label.
    ''' </summary>
    Public Function getQuotaUnitTypeList() As Channels.Message Implements IPAM00200StreamingService.getQuotaUnitTypeList
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of PAM00200CommonDTO)
        Dim lcProperty As String
        Dim lcQuota As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            lcProperty = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            lcQuota = R_Utility.R_GetStreamingContext(Of String)("CQUOTA_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CPROPERTY_ID = lcProperty
            loParam.CQUOTA_ID = lcQuota
            loParam.CUSER_ID = lcUser

            loRtn = oCls.getQuotaUnitTypeList(loParam)
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00200CommonDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getQuotaUnitTypeList")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' The third quota-scoped list reads property, quota and user, and returns the rows from
    ''' getQuotaVehicleTypeList under that same label.
    ''' </summary>
    Public Function getQuotaVehicleTypeList() As Channels.Message Implements IPAM00200StreamingService.getQuotaVehicleTypeList
        Dim oException As New R_Exception
        Dim oCls As New PAM00200CLS
        Dim loResult As Channels.Message = Nothing
        Dim loResultChunk As List(Of Byte())
        Dim loRtn As List(Of PAM00200CommonDTO)
        Dim lcProperty As String
        Dim lcQuota As String
        Dim lcUser As String
        Dim loParam As New PAM00200DTO

        Try
            lcProperty = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            lcQuota = R_Utility.R_GetStreamingContext(Of String)("CQUOTA_ID")
            lcUser = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CPROPERTY_ID = lcProperty
            loParam.CQUOTA_ID = lcQuota
            loParam.CUSER_ID = lcUser

            loRtn = oCls.getQuotaVehicleTypeList(loParam)
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00200CommonDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getQuotaVehicleTypeList")
            End If
        Catch ex As Exception
            oException.Add(ex)
        End Try

        ' Errors collected from any step inside the try, including context reads and chunking, are
        ' raised here rather than returned as a Nothing result.
        oException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

End Class
