' Streams three lookup lists for PAM00100: property combo entries, parking price rows and
' vehicle-type combo entries. No operation takes arguments. Each reads its inputs by key from the
' streaming context, copies them into a DTO and calls a back-end class. It then splits the
' returned list into byte chunks sized by R_BackGlobalVar.CHUNK_SIZE and writes them into a WCF
' Message labelled with the operation's own name. A Nothing list yields a Nothing message, and
' exceptions are gathered in an R_Exception and raised after the try block.
Imports R_Common
Imports System.ServiceModel
Imports R_BackEnd
Imports PAM00100Common
Imports PAM00100Back

Public Class PAM00100StreamingService
    Implements IPAM00100StreamingService

    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements Global.IXVEVIK.IPAM00100StreamingService.GetCmbProperty
        Dim loEx As R_Exception = New R_Exception
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim lcCCOMPANY_ID As String
        Dim lcCUSER_ID As String
        Dim llCls As New PAM00100CLS()
        Dim loParam As PAM00100DTO = New PAM00100DTO
        Dim loResultChunk As List(Of Byte())
        Dim loRtnCmbProp As List(Of ComboboxDTO)

        Try
            ' This operation reads the company and user keys, while the other two operations in
            ' this class read the property and user keys instead.
            lcCCOMPANY_ID = R_Utility.R_GetStreamingContext(Of String)("CCOMPANY_ID")
            lcCUSER_ID = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loParam.CCOMPANY_ID = lcCCOMPANY_ID
            loParam.CUSER_ID = lcCUSER_ID

            loRtnCmbProp = llCls.GetCmbProperty(loParam)
            ' When the back end returns Nothing, chunking and message writing are skipped and the
            ' method returns a Nothing Message; an empty list still goes through both steps.
            If loRtnCmbProp IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of ComboboxDTO)(loRtnCmbProp, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                ' The label passed here is the operation's own name, and each method in this class
                ' does the same, so a copied method needs this string changed to match.
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "GetCmbProperty")

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult

    End Function

    Public Function getParkingPriceList() As System.ServiceModel.Channels.Message Implements Global.IXVEVIK.IPAM00100StreamingService.getParkingPriceList
        Dim loEx As New R_Exception
        ' The price-list and vehicle-type operations use PAM00101CLS, whereas GetCmbProperty above
        ' uses PAM00100CLS.
        Dim llBackEndClass As New PAM00100Back.PAM00101CLS
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loParameter As New PAM00100Back.PAM00101DTO
        Dim loRtn As List(Of PAM00100Common.PAM00100CommonDTO)
        Dim loResultChunk As List(Of Byte())

        Try
            loParameter.CPROPERTY_ID = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            loParameter.CUSER_ID = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")

            loRtn = llBackEndClass.getParkingPriceList(loParameter)
            ' As in GetCmbProperty, a Nothing result leaves loResult as Nothing, and that is what
            ' the caller receives.
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00100Common.PAM00100CommonDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getParkingPriceList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function getCmbVehicleType() As System.ServiceModel.Channels.Message Implements Global.IXVEVIK.IPAM00100StreamingService.getCmbVehicleType
        Dim loEx As New R_Exception
        Dim llBackEndClass As New PAM00100Back.PAM00101CLS
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        ' Unlike getParkingPriceList, which fills a PAM00101DTO, this fills a PAM00100DTO before
        ' calling the same PAM00101CLS; both DTOs carry CPROPERTY_ID and CUSER_ID here.
        Dim loParameter As New PAM00100Back.PAM00100DTO
        Dim loRtn As List(Of PAM00100Common.ComboboxDTO)
        Dim loResultChunk As List(Of Byte())

        Try
            loParameter.CPROPERTY_ID = R_Utility.R_GetStreamingContext(Of String)("CPROPERTY_ID")
            loParameter.CUSER_ID = R_Utility.R_GetStreamingContext(Of String)("CUSER_ID")
            loRtn = llBackEndClass.getCmbVehicleType(loParameter)
            If loRtn IsNot Nothing Then
                loResultChunk = R_Utility.R_GetChunkData(Of PAM00100Common.ComboboxDTO)(loRtn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loResultChunk.AsEnumerable, "getCmbVehicleType")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
