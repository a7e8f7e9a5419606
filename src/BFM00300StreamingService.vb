' Exposes streaming operations that read their inputs from the current call's streaming context
' and pass them to a back-end class (BFM00300CLS, BFM00302CLS, BFM00303CLS or BFM00304CLS). Each
' returns the resulting list as a Message built from byte-array chunks. Every operation follows
' the same path: read context keys into a string or DTO, call the matching back-end method, split
' the list with R_GetChunkData using CHUNK_SIZE, and wrap the pieces with WriteToMessage. Any
' exception goes into an R_Exception that is checked after the Try block. The class has no fields,
' and each call creates its own back-end object and parameter DTO, so operations share no state
' and may be called in any order; the context keys each one reads are its only input.
Imports R_Common
Imports R_BackEnd
Imports R_StorageCentering
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Channels
Imports BFM00300COMMON
Imports BFM00300BACK

Public Class BFM00300StreamingService
    Implements IBFM00300StreamingService

    ''' <summary>
    ''' Reads only the language key and passes it to the back end as a plain string rather than
    ''' inside a DTO; the payment-method entries come back as ComboBoxDTO items.
    ''' </summary>
    Public Function GetCmbPaymentMethod() As Message Implements IBFM00300StreamingService.GetCmbPaymentMethod
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00300CLS()
        Dim lcLanguage As String
        Dim loResult As List(Of ComboBoxDTO)
        Dim loReturn As Message = Nothing

        Try
            lcLanguage = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loResult = loCls.GetCmbPaymentMethod(lcLanguage)

            ' A Nothing result leaves loReturn as Nothing, so the caller receives no message at
            ' all. An empty list is not Nothing and still goes through chunking.
            If loResult IsNot Nothing Then
                ' Converts the typed list into a list of byte arrays split according to the shared
                ' CHUNK_SIZE setting, which is the form WriteToMessage takes.
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                ' The second argument is the operation's own name; every method in this class
                ' passes its own name here.
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "GetCmbPaymentMethod")
            End If

        Catch ex As Exception
            ' The exception is recorded, not rethrown, so control always reaches the error check
            ' after the Try block.
            loEx.Add(ex)
        End Try

        ' This is the single place where errors gathered in loEx leave the method. Because it sits
        ' after the Try, a failure in the context reads, the back-end call, chunking or message
        ' writing is all reported the same way.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Unlike the other lists, properties are selected by company and user rather than by language;
    ''' both values are read from the context into a BFM00300DTO.
    ''' </summary>
    Public Function GetCmbProperty() As Message Implements IBFM00300StreamingService.GetCmbProperty
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00300CLS()
        Dim loResult As List(Of ComboBoxDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00300DTO

        Try
            With loParam
                .CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
                .CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            End With

            loResult = loCls.GetCmbProperty(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Lists facilities for one property in one language; only CPROPERTY_ID and CLANG_ID are set on
    ''' the DTO, and no other field is filled here.
    ''' </summary>
    Public Function getFacilityList() As Message Implements IBFM00300StreamingService.getFacilityList
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00300CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00300DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getFacilityList(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getFacilityList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Uses BFM00302CLS with a BFM00302DTO and adds CFACILITY_CODE to property and language, so the
    ''' fee list is narrowed to one facility of the property.
    ''' </summary>
    Public Function getBookingFeeList() As Message Implements IBFM00300StreamingService.getBookingFeeList
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00302CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00302DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getBookingFeeList(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getBookingFeeList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Returns ComboBoxDTO items from BFM00302CLS, whereas getCmbFacilityList4 reads the same two
    ''' keys but returns BFM00300CommonDTO items from BFM00304CLS.
    ''' </summary>
    Public Function getCmbFacilityList() As Message Implements IBFM00300StreamingService.getCmbFacilityList
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00302CLS()
        Dim loResult As List(Of ComboBoxDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00302DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getCmbFacilityList(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getCmbFacilityList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Reads the same three keys as getBookingFeeList but sends them through BFM00303CLS and
    ''' BFM00303DTO.
    ''' </summary>
    Public Function getVenueList() As Message Implements IBFM00300StreamingService.getVenueList
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00303CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00303DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getVenueList(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getVenueList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Takes property and language only; its result type is BFM00300CommonDTO even though the data
    ''' is requested as a combo list.
    ''' </summary>
    Public Function getCmbFacilityList4() As Message Implements IBFM00300StreamingService.getCmbFacilityList4
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00304CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00304DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getCmbFacilityList4(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getCmbFacilityList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Adds CFACILITY_CODE to property and language, so the venues returned are tied to one
    ''' facility.
    ''' </summary>
    Public Function getCmbVenueList4() As Message Implements IBFM00300StreamingService.getCmbVenueList4
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00304CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00304DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getCmbVenueList4(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getCmbVenueList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Reads venue, year and month, and is the only BFM00304 operation here that sends no CLANG_ID.
    ''' CYEAR and CMONTH travel as strings through CStr, with no range or format check at this
    ''' layer.
    ''' </summary>
    Public Function getViewList4() As Message Implements IBFM00300StreamingService.getViewList4
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00304CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00304DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
                .CVENUE_CODE = CStr(R_Utility.R_GetStreamingContext("CVENUE_CODE"))
                .CYEAR = CStr(R_Utility.R_GetStreamingContext("CYEAR"))
                .CMONTH = CStr(R_Utility.R_GetStreamingContext("CMONTH"))
            End With

            loResult = loCls.getViewList4(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getViewList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Selects by property, facility, venue, booking date and start time, plus language. The date
    ''' and time are passed as the strings the client put in the context; no parsing happens here.
    ''' </summary>
    Public Function getDailyList4() As Message Implements IBFM00300StreamingService.getDailyList4
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00304CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim loParam As New BFM00304DTO

        Try
            With loParam
                .CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
                .CFACILITY_CODE = CStr(R_Utility.R_GetStreamingContext("CFACILITY_CODE"))
                .CVENUE_CODE = CStr(R_Utility.R_GetStreamingContext("CVENUE_CODE"))
                .CBOOKING_DATE = CStr(R_Utility.R_GetStreamingContext("CBOOKING_DATE"))
                .CBOOKING_START_TIME = CStr(R_Utility.R_GetStreamingContext("CBOOKING_START_TIME"))
                .CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            End With

            loResult = loCls.getDailyList4(loParam)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getDailyList4")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
    ''' <summary>
    ''' Like GetCmbPaymentMethod, passes the language as a bare string to BFM00300CLS, but returns
    ''' BFM00300CommonDTO items instead of ComboBoxDTO.
    ''' </summary>
    Public Function getIconList() As Message Implements IBFM00300StreamingService.getIconList
        Dim loEx As New R_Exception()
        Dim loCls As New BFM00300CLS()
        Dim loResult As List(Of BFM00300CommonDTO)
        Dim loReturn As Message = Nothing
        Dim lcLanguage As String = ""

        Try
            lcLanguage = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loResult = loCls.getIconList(lcLanguage)

            If loResult IsNot Nothing Then
                Dim loByteResult As List(Of Byte()) = R_Utility.R_GetChunkData(Of BFM00300CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loByteResult.AsEnumerable, "getIconList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function
End Class
