' Streams ACT00100 lookup lists back to the client as WCF Messages. The operations take no
' parameters, so the caller must set, before invoking, each streaming-context key the operation
' reads. Each operation fills an ACT00100DTO from those keys and asks ACT00100CLS for a list. It
' chunks that list with the back-end CHUNK_SIZE and writes the chunks into a Message. Exceptions
' are gathered in an R_Exception and rethrown as a service exception after the Try.
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel.Channels
Imports ACT00100Common
Imports ACT00100Back
Partial Public Class ACT00100StreamingService
    Implements IACT00100StreamingService


    ''' <summary>
    ''' Tenants are filtered by property, building, floor and unit. A context value of Nothing
    ''' converts to a Nothing string, so that field reaches the back end unset.
    ''' </summary>
    Public Function GetCmbTenant() As Message Implements IACT00100StreamingService.GetCmbTenant
        Dim lcListACT00100Response As List(Of ACT00100CommonDTO)
        Dim lcACT00100DTO As New ACT00100DTO
        Dim loGetCmbTenant As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New ACT00100CLS()
        Try

            lcACT00100DTO.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcACT00100DTO.CBUILDING_ID = CType(R_Utility.R_GetStreamingContext("CBUILDING_ID"), String)
            lcACT00100DTO.CFLOOR_ID = CType(R_Utility.R_GetStreamingContext("CFLOOR_ID"), String)
            lcACT00100DTO.CUNIT_ID = CType(R_Utility.R_GetStreamingContext("CUNIT_ID"), String)

            lcListACT00100Response = loCls.GetCmbTenant(lcACT00100DTO)

            ' Only a non-Nothing list is chunked and written. Otherwise loRtn keeps its Nothing
            ' initial value, and the caller receives Nothing. An empty list still goes through
            ' chunking.
            If lcListACT00100Response IsNot Nothing Then

                loGetCmbTenant = R_Utility.R_GetChunkData(lcListACT00100Response, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbTenant.AsEnumerable(), "GetCmbTenant")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function
    Public Function GetCmbReplacementCardNo() As Message Implements IACT00100StreamingService.GetCmbReplacementCardNo
        Dim lcListACT00100Response As List(Of ACT00100CommonDTO)
        Dim lcACT00100DTO As New ACT00100DTO
        Dim loGetCmbReplacementCardNo As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New ACT00100CLS()
        Try

            lcACT00100DTO.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcACT00100DTO.CBUILDING_ID = CType(R_Utility.R_GetStreamingContext("CBUILDING_ID"), String)
            lcACT00100DTO.CFLOOR_ID = CType(R_Utility.R_GetStreamingContext("CFLOOR_ID"), String)
            lcACT00100DTO.CUNIT_ID = CType(R_Utility.R_GetStreamingContext("CUNIT_ID"), String)
            ' ICARD_TYPE is the only numeric filter here. CType turns a Nothing value into 0 and a
            ' string such as "2" into 2. A non-numeric string throws, and the error is reported
            ' through lcExc.
            lcACT00100DTO.ICARD_TYPE = CType(R_Utility.R_GetStreamingContext("ICARD_TYPE"), Integer)

            lcListACT00100Response = loCls.GetCmbReplacementCardNo(lcACT00100DTO)

            If lcListACT00100Response IsNot Nothing Then

                loGetCmbReplacementCardNo = R_Utility.R_GetChunkData(lcListACT00100Response, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbReplacementCardNo.AsEnumerable(), "GetCmbReplacementCardNo")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try
        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    ''' <summary>
    ''' Unlike the tenant and card lookups, property options are filtered by company and user and
    ''' come back as ComboBoxDTO items rather than ACT00100CommonDTO.
    ''' </summary>
    Public Function GetCmbProperty() As Message Implements IACT00100StreamingService.GetCmbProperty
        Dim loGetCmbProperty As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New ACT00100CLS()
        Dim lcACT00100DTO As New ACT00100DTO


        Try
            lcACT00100DTO.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            lcACT00100DTO.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)


            Dim loResult As List(Of ComboBoxDTO) = loCls.GetCmbProperty(lcACT00100DTO)


            If loResult IsNot Nothing Then

                loGetCmbProperty = R_Utility.R_GetChunkData(loResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetCmbProperty.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function
    Public Function getCmbPaymentType() As Message Implements IACT00100StreamingService.getCmbPaymentType
        Dim loGetCmbPaymentType As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New ACT00100CLS()
        Dim lcACT00100DTO As New ACT00100DTO


        Try
            ' Payment-type options depend only on the language key, so this operation needs no
            ' property or unit context.
            lcACT00100DTO.CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            Dim loResult As List(Of ComboBoxDTO) = loCls.getCmbPaymentType(lcACT00100DTO)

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
