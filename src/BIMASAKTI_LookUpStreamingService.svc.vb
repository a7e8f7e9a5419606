' Serves five lookup queries as streamed WCF messages. Each operation reads its filter values from
' the streaming context by key, fills a parameter DTO and asks a new BIMASAKTI_LookUpCLS for a
' list. It turns that list into byte chunks with R_GetChunkData and writes them into a Message.
' Any exception is gathered into an R_Exception, and ConvertAndThrowToServiceExceptionIfErrors
' runs only after the Try block, so the caller receives a thrown service exception instead of a
' returned value. No state is kept between calls, because each call builds its own back-end
' object.
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Channels
Imports BIMASAKTI_LookUpCommon
Imports BIMASAKTI_LookUpBack
Public Class BIMASAKTI_LookUpStreamingService
    Implements IBIMASAKTI_LookUpStreamingService

    ''' <summary>
    ''' The method takes no arguments, so the caller must place CCODE, LWITH_CHILD and CLANG_ID in
    ''' the streaming context before calling.
    ''' </summary>
    Public Function RFT_GET_GSB_GEOGRAPHY_INFO() As Message Implements IBIMASAKTI_LookUpStreamingService.RFT_GET_GSB_GEOGRAPHY_INFO
        Dim loEx As New R_Exception
        Dim loBck As New BIMASAKTI_LookUpCLS
        Dim loResult As List(Of RFT_GET_GSB_GEOGRAPHY_INFODTO)
        Dim loRtn As List(Of Byte())
        Dim loMsg As Message = Nothing
        Dim loPar As New ParameterDTO

        Try
            With loPar
                .CCODE = CType(R_Utility.R_GetStreamingContext("CCODE"), String)
                ' CType turns a context value of Nothing into False, so a missing LWITH_CHILD acts
                ' as False, while the string "True" converts to True.
                .LWITH_CHILD = CType(R_Utility.R_GetStreamingContext("LWITH_CHILD"), Boolean)
                .CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)
            End With

            loResult = loBck.RFT_GET_GSB_GEOGRAPHY_INFO(loPar)
            ' The chunk size comes from the shared R_BackGlobalVar.CHUNK_SIZE, so changing it
            ' there changes how every operation here splits its result.
            loRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
            ' The label passed matches the operation name. loMsg is set only here, so it stays
            ' Nothing whenever an earlier step throws.
            loMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable(), "RFT_GET_GSB_GEOGRAPHY_INFO")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call runs after the Try block so that a caught exception is rethrown as a service
        ' exception; when it throws, the Return below is never reached.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMsg
    End Function

    ''' <summary>
    ''' Units are filtered by CPROPERTY_ID, CTENANT_ID and CLANG_ID. A context value of Nothing
    ''' converts to a Nothing string rather than failing here.
    ''' </summary>
    Public Function getLookUpUnit() As Message Implements IBIMASAKTI_LookUpStreamingService.getLookUpUnit
        Dim loEx As New R_Exception
        Dim loBck As New BIMASAKTI_LookUpCLS
        Dim loResult As List(Of LookUpUnitListDTO)
        Dim loRtn As List(Of Byte())
        Dim loMsg As Message = Nothing
        Dim loPar As New LookUpUnitDTO

        Try
            With loPar
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CTENANT_ID = CType(R_Utility.R_GetStreamingContext("CTENANT_ID"), String)
                .CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)
            End With

            loResult = loBck.getLookUpUnit(loPar)
            loRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable(), "getLookUpUnit")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMsg
    End Function

    ''' <summary>
    ''' The facility lookup adds CPROGRAM_ID and an LACTIVE flag; as with LWITH_CHILD, an LACTIVE
    ''' value of Nothing becomes False.
    ''' </summary>
    Public Function getLookUpFacility() As Message Implements IBIMASAKTI_LookUpStreamingService.getLookUpFacility
        Dim loEx As New R_Exception
        Dim loBck As New BIMASAKTI_LookUpCLS
        Dim loResult As List(Of LookUpFacilityListDTO)
        Dim loRtn As List(Of Byte())
        Dim loMsg As Message = Nothing
        Dim loPar As New LookUpFacilityDTO

        Try
            With loPar
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CPROGRAM_ID = CType(R_Utility.R_GetStreamingContext("CPROGRAM_ID"), String)
                .CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)
                .LACTIVE = CType(R_Utility.R_GetStreamingContext("LACTIVE"), Boolean)
            End With

            loResult = loBck.getLookUpFacility(loPar)
            loRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable(), "getLookUpFacility")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMsg
    End Function

    ''' <summary>
    ''' The venue lookup narrows the facility filters by CFACILITY_CODE, so it reads five context
    ''' keys.
    ''' </summary>
    Public Function getLookUpVenue() As Message Implements IBIMASAKTI_LookUpStreamingService.getLookUpVenue
        Dim loEx As New R_Exception
        Dim loBck As New BIMASAKTI_LookUpCLS
        Dim loResult As List(Of LookUpVenueListDTO)
        Dim loRtn As List(Of Byte())
        Dim loMsg As Message = Nothing
        Dim loPar As New LookUpVenueDTO

        Try
            With loPar
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CFACILITY_CODE = CType(R_Utility.R_GetStreamingContext("CFACILITY_CODE"), String)
                .CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)
                .CPROGRAM_ID = CType(R_Utility.R_GetStreamingContext("CPROGRAM_ID"), String)
                .LACTIVE = CType(R_Utility.R_GetStreamingContext("LACTIVE"), Boolean)
            End With

            loResult = loBck.getLookUpVenue(loPar)
            loRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable(), "getLookUpVenue")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMsg
    End Function

    ''' <summary>
    ''' The body is empty, so calling this has no effect, and none of its six parameters is ever
    ''' read.
    ''' </summary>
    Public Sub Dummy(poPar As List(Of ParameterDTO), poPar1 As List(Of cmbBoxDTO), poPar2 As List(Of LookUpUnitDTO), poPar3 As List(Of LookUpFacilityDTO), poPar4 As List(Of LookUpVenueDTO), poPar5 As List(Of LookUpAllUnitDTO)) Implements IBIMASAKTI_LookUpStreamingService.Dummy

    End Sub

    ''' <summary>
    ''' Only CPROPERTY_ID is read, so every other field of the LookUpAllUnitDTO keeps whatever value
    ''' its constructor gives it.
    ''' </summary>
    Public Function getLookUpAllUnit() As Message Implements IBIMASAKTI_LookUpStreamingService.getLookUpAllUnit
        Dim loEx As New R_Exception
        Dim loBck As New BIMASAKTI_LookUpCLS
        Dim loResult As List(Of LookUpAllUnitListDTO)
        Dim loRtn As List(Of Byte())
        Dim loMsg As Message = Nothing
        Dim loPar As New LookUpAllUnitDTO

        Try
            With loPar
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            End With

            loResult = loBck.getLookUpAllUnit(loPar)
            loRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMsg = R_StreamUtility(Of Byte()).WriteToMessage(loRtn.AsEnumerable(), "getLookUpAllUnit")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loMsg
    End Function

End Class
