' Returns BCM00100 lookup lists as chunked WCF Messages. Each method reads its single filter from
' the streaming context and calls BCM00100CLS. If the list is not Nothing, the method converts it
' to byte chunks of CHUNK_SIZE and writes them into the Message; otherwise it returns Nothing.
' Errors are collected and rethrown in service form after the Try.
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel.Channels
Imports BCM00100Common
Imports BCM00100Back
Partial Public Class BCM00100StreamingService
    Implements IBCM00100StreamingService

    Public Function getCmbProperty() As Message Implements IBCM00100StreamingService.getCmbProperty
        Dim loGetCmbProperty As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00100CLS()
        Dim lcBCM00100 As New BCM00100DTO

        Try
            ' The value under context key CCOMPANY_ID is stored in the DTO's CCCOMPANY_ID
            ' property, which carries it to the back end.
            lcBCM00100.CCCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            Dim loResult As List(Of BCM00100CommonDTO) = loCls.getCmbProperty(lcBCM00100)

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

    Public Function getCmbPaymentType() As Message Implements IBCM00100StreamingService.getCmbPaymentType
        Dim loGetCmbPaymentType As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim lcBCM00100 As New BCM00100DTO
        Dim loCls As New BCM00100CLS()

        Try
            ' Payment types are filtered by language only. A Nothing context value reaches the
            ' back end as a Nothing CLANG_ID.
            lcBCM00100.CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            Dim loResult As List(Of BCM00100CommonDTO) = loCls.getCmbPaymentType(lcBCM00100)

            If loResult IsNot Nothing Then
                loGetCmbPaymentType = R_Utility.R_GetChunkData(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbPaymentType.AsEnumerable(), "getCmbPaymentType")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
