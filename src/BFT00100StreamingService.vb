Imports BFT00100Back
Imports BFT00100Common
Imports R_BackEnd
Imports R_Common
Imports System.ServiceModel.Channels

''' <summary>
''' Every operation reads its inputs from the streaming context rather than parameters. A list
''' result is chunked and streamed, and errors come back as a service fault.
''' </summary>
Partial Public Class BFT00100StreamingService
    Implements IBFT00100StreamingService

    ''' <summary>
    ''' Reads three context keys (property, program and language) into a fresh BFT00100DTO, passes
    ''' it to BFT00100CLS.getBookingList and streams the returned rows. Each call builds its own
    ''' exception holder, back-end object and DTO, so nothing is shared between requests.
    ''' </summary>
    Public Function getBookingList() As Message Implements IBFT00100StreamingService.getBookingList
        ' Collects any exception raised inside the Try, including ones from chunking or message
        ' building, so that every failure comes back through the same fault path.
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00100DTO

        Try
            ' Each key is read by name and converted with CStr. The key spelled here must match
            ' the one the client put into the streaming context, or the DTO field is not filled
            ' from it.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CPROGRAM_ID = CStr(R_Utility.R_GetStreamingContext("CPROGRAM_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            ' This is the only call into the back end. Everything after it only reshapes the
            ' returned list for transport.
            loTempResult = loCls.getBookingList(loData)

            ' When the back end returns Nothing, no message is built and Nothing goes back to the
            ' client.
            If loTempResult IsNot Nothing Then
                ' The type argument must match the element type of the list (BFT00100CommonDTO
                ' here). The list becomes a list of byte arrays sized by the shared CHUNK_SIZE
                ' setting. An empty but non-Nothing list still goes through this step and still
                ' produces a message.
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The name passed here is this operation's own; keep it in step with the method
                ' when copying this block.
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getBookingList")
            End If

        Catch ex As Exception
            ' Execution continues after the Catch, so lcOutput may still be Nothing here. It is
            ' never returned in that case, because the call below raises the fault first.
            loEx.Add(ex)
        End Try

        ' Raised after the Try so that exceptions caught above become a fault. Without this call
        ' errors would be swallowed and Nothing returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        ' Reached only when no error was collected. The value is either the streamed message or
        ' Nothing when the back end returned Nothing.
        Return lcOutput
    End Function
    ''' <summary>
    ''' Follows the same read, call, chunk and stream sequence as getBookingList. The differences
    ''' are that company and user come from the context and the rows are ComboBoxDTO.
    ''' </summary>
    Public Function GetCmbProperty() As Message Implements IBFT00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim lcOutput As Message = Nothing
        ' ComboBoxDTO is the element type, so the chunking call below must use ComboBoxDTO as its
        ' type argument, not BFT00100CommonDTO.
        Dim loTempResult As List(Of ComboBoxDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00100DTO

        Try
            ' Scoped by company and user only, like the property combo in BFR00300.
            loData.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            ' CPROPERTY_ID and CLANG_ID are left unset on this DTO. Only the two fields filled
            ' above reach GetCmbProperty.
            loTempResult = loCls.GetCmbProperty(loData)

            If loTempResult IsNot Nothing Then
                ' Same chunking step as in getBookingList, typed for ComboBoxDTO rows.
                loTempResultSabil = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function
    ''' <summary>
    ''' Returns the facility list for one property in the requested language. Its output is the
    ''' facility code that getCmbVenueList4 and the later lists read back from CFACILITY_CODE.
    ''' </summary>
    Public Function getCmbFacilityList4() As Message Implements IBFT00100StreamingService.getCmbFacilityList4
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00100DTO

        Try
            ' Unlike getBookingList, CPROGRAM_ID is not read, so only property and language reach
            ' the back end.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            ' The back-end method name matches this operation's name, as it does for every
            ' operation in this class.
            loTempResult = loCls.getCmbFacilityList4(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getCmbFacilityList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function
    ''' <summary>
    ''' Third step of the property, facility and venue cascade. It needs the facility code chosen
    ''' from getCmbFacilityList4's result.
    ''' </summary>
    Public Function getCmbVenueList4() As Message Implements IBFT00100StreamingService.getCmbVenueList4
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00100DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            ' Venues are requested by property and facility code together, so both keys must be
            ' set.
            loData.CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            ' The DTO carries property, facility and language. Other fields of BFT00100DTO stay at
            ' their defaults.
            loTempResult = loCls.getCmbVenueList4(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getCmbVenueList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    ''' <summary>
    ''' Builds the view list for one venue in a given year and month. CLANG_ID is not read here,
    ''' unlike in the combo lists.
    ''' </summary>
    Public Function getViewList4() As Message Implements IBFT00100StreamingService.getViewList4
        Dim loEx As New R_Exception
        Dim loCls As New BFT00100CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00100DTO

        Try
            ' The first three keys repeat the cascade keys, so the client must already have a
            ' venue selected before calling this operation.
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
            loData.CVENUE_CODE = CStr(R_Utility.R_GetStreamingContext("CVENUE_CODE"))
            ' CYEAR and CMONTH are passed as strings and are not validated here.
            loData.CYEAR = CStr(R_Utility.R_GetStreamingContext("CYEAR"))
            loData.CMONTH = CStr(R_Utility.R_GetStreamingContext("CMONTH"))

            ' All five values are passed together in one BFT00100DTO.
            loTempResult = loCls.getViewList4(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getViewList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    ''' <summary>
    ''' Reads property, facility, venue, booking date, selected time and program ID. It calls
    ''' BFT00103CLS rather than BFT00100CLS and streams the detail rows it returns.
    ''' </summary>
    Public Function getBookFacilityDetailList() As Message Implements IBFT00100StreamingService.getBookFacilityDetailList
        Dim loEx As New R_Exception
        ' The detail, payment-type, tenant and current-time lists go through BFT00103CLS. Detail,
        ' tenant and current-time use BFT00103DTO for input and still return BFT00100CommonDTO
        ' rows. Payment types take only a language ID and return ComboBoxDTO.
        Dim loCls As New BFT00103CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        ' The input type is BFT00103DTO, which has CBOOKING_DATE and CSELECTED_TIME fields. The
        ' result list type is still BFT00100CommonDTO.
        Dim loData As New BFT00103DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
            loData.CVENUE_CODE = CStr(R_Utility.R_GetStreamingContext("CVENUE_CODE"))
            loData.CBOOKING_DATE = CStr(R_Utility.R_GetStreamingContext("CBOOKING_DATE"))
            ' CBOOKING_DATE and CSELECTED_TIME are passed on as strings; no format check happens
            ' here.
            loData.CSELECTED_TIME = CStr(R_Utility.R_GetStreamingContext("CSELECTED_TIME"))
            ' CPROGRAM_ID is read for this operation, but CLANG_ID is not.
            loData.CPROGRAM_ID = CStr(R_Utility.R_GetStreamingContext("CPROGRAM_ID"))
            loTempResult = loCls.getBookFacilityDetailList(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getBookFacilityDetailList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    ''' <summary>
    ''' The only operation that sends a plain string to the back end instead of a DTO.
    ''' </summary>
    Public Function getPaymentTypeList() As Message Implements IBFT00100StreamingService.getPaymentTypeList
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of ComboBoxDTO)
        Dim loTempResultSabil As List(Of Byte())
        ' Starts as an empty string and is overwritten by the context value before use.
        Dim lcLangID As String = ""

        Try
            ' Only the language ID is sent; this list is not filtered by property.
            lcLangID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            ' The language ID is passed directly as the argument to getPaymentTypeList.
            loTempResult = loCls.getPaymentTypeList(lcLangID)

            If loTempResult IsNot Nothing Then
                ' Uses ComboBoxDTO as the type argument, to match the list returned by
                ' getPaymentTypeList.
                loTempResultSabil = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getPaymentTypeList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    ''' <summary>
    ''' The shortest input of all operations, a single key read into BFT00103DTO before calling
    ''' getTenantList.
    ''' </summary>
    Public Function getTenantList() As Message Implements IBFT00100StreamingService.getTenantList
        Dim loEx As New R_Exception
        ' A new BFT00103CLS is created per call, as in the other BFT00103 operations.
        Dim loCls As New BFT00103CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As New BFT00103DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            ' Tenants are filtered by property alone.
            loTempResult = loCls.getTenantList(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getTenantList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    ''' <summary>
    ''' Sends the booking date and booking number along with the cascade keys. It returns the time
    ''' rows from BFT00103CLS.getCurrentTimeList.
    ''' </summary>
    Public Function getCurrentTimeList() As Message Implements IBFT00100StreamingService.getCurrentTimeList
        Dim loEx As New R_Exception
        Dim loCls As New BFT00103CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFT00100CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        ' CSELECTED_TIME and CPROGRAM_ID, which getBookFacilityDetailList fills, stay unset on
        ' this DTO.
        Dim loData As New BFT00103DTO

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
            loData.CVENUE_CODE = CStr(R_Utility.R_GetStreamingContext("CVENUE_CODE"))
            loData.CBOOKING_DATE = CStr(R_Utility.R_GetStreamingContext("CBOOKING_DATE"))
            ' CBOOKING_NO is sent together with property, facility, venue and date. All five reach
            ' getCurrentTimeList in one DTO.
            loData.CBOOKING_NO = CStr(R_Utility.R_GetStreamingContext("CBOOKING_NO"))

            ' Receives only the five fields set above.
            loTempResult = loCls.getCurrentTimeList(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFT00100CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getCurrentTimeList")
            End If

        Catch ex As Exception
            ' Any failure from the context reads, the back end or streaming ends up here. The
            ' fault raised below then reports it.
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        ' Nothing is returned only when the back end gave Nothing and no error was collected.
        Return lcOutput
    End Function
    
End Class
