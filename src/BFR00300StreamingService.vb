' Exposes three streaming operations. Each one reads its request values from the streaming context
' by key, copies them into a new BFR00300DTO, calls the BFR00300CLS method of the same name, and
' splits the returned list into byte chunks of R_BackGlobalVar.CHUNK_SIZE before writing them into
' a message. Exceptions raised inside the Try are collected in an R_Exception and are thrown as a
' service exception only after the block ends. A caller therefore gets a message, Nothing, or a
' service fault.
Imports BFR00300Back
Imports BFR00300Common
Imports R_BackEnd
Imports R_Common
Imports System.ServiceModel.Channels

Public Class BFR00300StreamingService
    Implements IBFR00300StreamingService
    Public Function GetCmbProperty() As Message Implements IBFR00300StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New BFR00300CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of ComboBoxDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As BFR00300DTO = New BFR00300DTO()

        Try
            ' Only company and user are read here, so the combo query gets no property or language
            ' value from the caller.
            loData.CCOMPANY_ID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))

            loTempResult = loCls.GetCmbProperty(loData)

            ' When the business layer returns Nothing, no message is built and the method returns
            ' Nothing instead of an empty stream.
            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The chunked byte arrays are streamed as one sequence, and the string argument
                ' labels it with this operation's name.
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This sits outside the Try, so an error collected above is thrown once as a service
        ' exception instead of being lost. With no errors it does nothing and lcOutput is
        ' returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function
    Public Function getFacilityList() As Message Implements IBFR00300StreamingService.getFacilityList
        Dim loEx As New R_Exception
        Dim loCls As New BFR00300CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFR00300CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As BFR00300DTO = New BFR00300DTO()

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))
            loData.CPROGRAM_ID = CStr(R_Utility.R_GetStreamingContext("CPROGRAM_ID"))
            ' CBool converts the context object. A value that cannot be converted throws inside
            ' the Try and reaches the caller through loEx.
            loData.LACTIVE = CBool(R_Utility.R_GetStreamingContext("LACTIVE"))


            loTempResult = loCls.getFacilityList(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFR00300CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getFacilityList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function

    Public Function getReport() As Message Implements IBFR00300StreamingService.getReport
        Dim loEx As New R_Exception
        Dim loCls As New BFR00300CLS()
        Dim lcOutput As Message = Nothing
        Dim loTempResult As List(Of BFR00300CommonDTO)
        Dim loTempResultSabil As List(Of Byte())
        Dim loData As BFR00300DTO = New BFR00300DTO()

        Try
            loData.CPROPERTY_ID = CStr(R_Utility.R_GetStreamingContext("CPROPERTY_ID"))
            ' The dates and the facility list arrive as single strings and are passed to the
            ' business layer without being parsed here.
            loData.CDATES = CStr(R_Utility.R_GetStreamingContext("CDATES"))
            loData.CFACILITY_LIST = CStr(R_Utility.R_GetStreamingContext("CFACILITY_LIST"))
            loData.CUSER_ID = CStr(R_Utility.R_GetStreamingContext("CUSER_ID"))
            loData.CLANG_ID = CStr(R_Utility.R_GetStreamingContext("CLANG_ID"))

            
            loTempResult = loCls.getReport(loData)

            If loTempResult IsNot Nothing Then
                loTempResultSabil = R_Utility.R_GetChunkData(Of BFR00300CommonDTO)(loTempResult, R_BackGlobalVar.CHUNK_SIZE)
                lcOutput = R_StreamUtility(Of Byte()).WriteToMessage(loTempResultSabil.AsEnumerable(), "getReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcOutput
    End Function
End Class
