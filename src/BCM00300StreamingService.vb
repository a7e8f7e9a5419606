' Serves BCM00300 card data and combo-box options as chunked WCF Messages. The operations take no
' arguments and pull their filters from the streaming context, so the caller must set those keys
' first: property and user for the card list, language for card types, and company for properties.
' Each fills a BCM00300DTO and calls BCM00300CLS, and only a non-Nothing list is chunked with
' CHUNK_SIZE and written to the Message. Exceptions are collected and rethrown in service form
' after the Try.
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel.Channels
Imports BCM00300Common
Imports BCM00300Back


Public Class BCM00300StreamingService
    Implements IBCM00300StreamingService

    Public Function getCardList() As Message Implements IBCM00300StreamingService.getCardList
        Dim lcGetCardList As List(Of Byte())
        Dim lcRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00300CLS()
        Dim lcBCM00300DTO As New BCM00300DTO


        Try
            lcBCM00300DTO.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcBCM00300DTO.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            ' The card list is scoped by both property and user. Either field is Nothing in the
            ' DTO if its context value is Nothing.
            Dim loResult As List(Of BCM00300CommonDTO) = loCls.getCardList(lcBCM00300DTO)

            If loResult IsNot Nothing Then

                lcGetCardList = R_Utility.R_GetChunkData(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                lcRtn = R_StreamUtility(Of Byte()).WriteToMessage(lcGetCardList.AsEnumerable(), "getCardList")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcRtn
    End Function

    Public Function getCmbCardType() As Message Implements IBCM00300StreamingService.getCmbCardType
        Dim loGetCmbCardType As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00300CLS()
        Dim lcBCM00300DTO As New BCM00300DTO


        Try
            ' Card-type options are requested by language alone, like the payment-type lookups in
            ' the other streaming services.
            lcBCM00300DTO.CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            Dim loResult As List(Of BCM00300CommonDTO) = loCls.getCmbCardType(lcBCM00300DTO)

            If loResult IsNot Nothing Then

                loGetCmbCardType = R_Utility.R_GetChunkData(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbCardType.AsEnumerable(), "getCmbCardType")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function getCmbProperty() As Message Implements IBCM00300StreamingService.getCmbProperty
        Dim loGetCmbProperty As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00300CLS()
        Dim lcBCM00300DTO As New BCM00300DTO


        Try
            ' The value under context key CCOMPANY_ID is stored in the DTO's CCCOMPANY_ID property
            ' before the property lookup.
            lcBCM00300DTO.CCCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            Dim loResult As List(Of BCM00300CommonDTO) = loCls.getCmbProperty(lcBCM00300DTO)

            If loResult IsNot Nothing Then

                loGetCmbProperty = R_Utility.R_GetChunkData(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbProperty.AsEnumerable(), "getCmbProperty")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

End Class
