' Streams BLR00100 combo-box lists and report rows as WCF messages. Each operation reads its
' inputs from the streaming context and calls a new BLR00100CLS. Only when the result list is not
' Nothing does it chunk the list with R_GetChunkData and write the chunks into a Message. A
' Nothing result therefore returns a Nothing Message without error, while any exception is
' collected into an R_Exception and rethrown as a service exception after the Try block.
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Channels
Imports BLR00100Common
Imports R_Common
Imports R_BackEnd
Imports BLR00100Back
Public Class BLR00100StreamingService
    Implements IBLR00100StreamingService

    ''' <summary>
    ''' Building options are requested for the CPROPERTY_ID and CUSER_ID in the streaming context,
    ''' packed into a BLR00100DTO from BLR00100Back. Fields not set here are left as the DTO creates
    ''' them.
    ''' </summary>
    Public Function getCmbBuilding() As Message Implements IBLR00100StreamingService.getCmbBuilding
        Dim loEx As New R_Exception
        Dim llobj As New BLR00100CLS
        Dim lcRtn As List(Of Byte())
        Dim lcMsg As Message = Nothing
        Dim lloResult As List(Of ComboboxDTO)
        Dim loPar As New BLR00100Back.BLR00100DTO

        Try
            loPar.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lloResult = llobj.getCmbBuilding(loPar)
            ' The Nothing check decides the reply. An empty list that is not Nothing is still
            ' chunked, while Nothing skips chunking and leaves lcMsg as Nothing.
            If lloResult IsNot Nothing Then
                lcRtn = R_Utility.R_GetChunkData(lloResult, R_BackGlobalVar.CHUNK_SIZE)
                lcMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcRtn.AsEnumerable(), "getCmbBuilding")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcMsg
    End Function

    ''' <summary>
    ''' Gender options are requested with only the property id, passed as a plain string rather than
    ''' a DTO.
    ''' </summary>
    Public Function getCmbGender() As Message Implements IBLR00100StreamingService.getCmbGender
        Dim loEx As New R_Exception
        Dim llobj As New BLR00100CLS
        Dim lcRtn As List(Of Byte())
        Dim lcMsg As Message = Nothing
        Dim lcPar As String
        Dim lloResult As List(Of ComboboxDTO)

        ' This starting value is replaced inside the Try before it is used, so the back end
        ' receives the context value, which is Nothing if the context holds Nothing.
        lcPar = ""

        Try
            lcPar = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)

            lloResult = llobj.getCmbGender(lcPar)
            If lloResult IsNot Nothing Then
                lcRtn = R_Utility.R_GetChunkData(lloResult, R_BackGlobalVar.CHUNK_SIZE)
                lcMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcRtn.AsEnumerable(), "getCmbGender")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcMsg
    End Function

    ''' <summary>
    ''' Nationality options follow the same single-string pattern as getCmbGender, keyed on
    ''' CPROPERTY_ID.
    ''' </summary>
    Public Function getCmbNationality() As Message Implements IBLR00100StreamingService.getCmbNationality
        Dim loEx As New R_Exception
        Dim llobj As New BLR00100CLS
        Dim lcRtn As List(Of Byte())
        Dim lcMsg As Message = Nothing
        Dim lcPar As String
        Dim lloResult As List(Of ComboboxDTO)

        lcPar = ""

        Try
            lcPar = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)

            lloResult = llobj.getCmbNationality(lcPar)
            If lloResult IsNot Nothing Then
                lcRtn = R_Utility.R_GetChunkData(lloResult, R_BackGlobalVar.CHUNK_SIZE)
                lcMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcRtn.AsEnumerable(), "getCmbNationality")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcMsg
    End Function

    ''' <summary>
    ''' Property options are filtered by company and user rather than by property, so this call
    ''' reads CCOMPANY_ID and CUSER_ID from the context.
    ''' </summary>
    Public Function GetCmbProperty() As Message Implements IBLR00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim llobj As New BLR00100CLS
        Dim lcRtn As List(Of Byte())
        Dim lcMsg As Message = Nothing
        Dim lloResult As List(Of ComboboxDTO)
        Dim loPar As New BLR00100Back.BLR00100DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lloResult = llobj.GetCmbProperty(loPar)
            If lloResult IsNot Nothing Then
                lcRtn = R_Utility.R_GetChunkData(lloResult, R_BackGlobalVar.CHUNK_SIZE)
                lcMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcRtn.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcMsg
    End Function

    ''' <summary>
    ''' The report filters, mostly paired from/to bounds, are read from ten context keys, and the
    ''' matching BLR00100CommonDTO rows are returned as a stream.
    ''' </summary>
    Public Function getReport() As Message Implements IBLR00100StreamingService.getReport
        Dim loEx As New R_Exception
        Dim loBLR00100res As New BLR00100CLS
        Dim lcMsg As Message = Nothing
        Dim lcRtn As List(Of Byte())
        Dim loPar As New BLR00100Back.BLR00100DTO

        Try

            With loPar
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CBUILDING_ID_FROM = CType(R_Utility.R_GetStreamingContext("CBUILDING_ID_FROM"), String)
                .CBUILDING_ID_TO = CType(R_Utility.R_GetStreamingContext("CBUILDING_ID_TO"), String)
                .CNATIONALITY_FROM = CType(R_Utility.R_GetStreamingContext("CNATIONALITY_FROM"), String)
                .CNATIONALITY_TO = CType(R_Utility.R_GetStreamingContext("CNATIONALITY_TO"), String)
                ' The age bounds convert with CType to Integer. A context value of Nothing gives 0
                ' and the string "25" gives 25, while a non-numeric string throws and is reported
                ' through loEx.
                .IAGE_FROM = CType(R_Utility.R_GetStreamingContext("IAGE_FROM"), Integer)
                .IAGE_TO = CType(R_Utility.R_GetStreamingContext("IAGE_TO"), Integer)
                .CGENDER = CType(R_Utility.R_GetStreamingContext("CGENDER"), String)
                .CREPORT_TYPE = CType(R_Utility.R_GetStreamingContext("CREPORT_TYPE"), String)
                ' LAGE becomes False when its context value is Nothing.
                .LAGE = CType(R_Utility.R_GetStreamingContext("LAGE"), Boolean)

            End With

            Dim loResult As List(Of BLR00100CommonDTO) = loBLR00100res.getReport(loPar)

            If loResult IsNot Nothing Then
                lcRtn = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)
                lcMsg = R_StreamUtility(Of Byte()).WriteToMessage(lcRtn.AsEnumerable(), "getReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This runs after the Try, so a failed report throws before lcMsg is returned; a
        ' successful call whose result is Nothing still returns Nothing.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return lcMsg
    End Function
End Class
