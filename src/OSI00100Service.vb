' Exposes the OSI00100 back-end class through two service classes: one for fetching and saving a
' single record, and one for three streamed lists. Each method creates its own OSI00100CLS,
' forwards the call, and catches any exception into an R_Exception that is raised as a service
' fault after the Try block. The streaming methods take no arguments. They read their inputs from
' the streaming context, so the caller must put those keys there first. Their result lists are
' turned into byte-array chunks and wrapped in a WCF Message, and a Nothing list yields a Nothing
' message.
Imports OSI00100Common
Imports OSI00100Back
Imports R_BackEnd
Imports R_Common
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Public Class OSI00100Service
    Implements IOSI00100Service

    Public Function Svc_R_Save(poEntity As OSI00100DTO, poCRUDMode As R_Common.eCRUDMode) As OSI00100DTO Implements IOSI00100Service.Svc_R_Save
        ' Gathers any exception from the Try so it is raised once, in the service's fault form,
        ' instead of escaping as a raw exception.
        Dim loEx As New R_Exception
        Dim loCls As New OSI00100CLS
        Dim loRtn As OSI00100DTO = Nothing

        Try
            ' poCRUDMode is passed through unchanged, so the back-end save sees the mode the
            ' caller chose.
            loRtn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Called outside the Try so the fault it raises is not caught and re-added by the Catch
        ' above; when nothing was collected, execution falls through and loRtn is returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Sub Svc_R_Delete(poEntity As OSI00100DTO) Implements IOSI00100Service.Svc_R_Delete

    End Sub

    Public Function Svc_R_GetRecord(poEntity As OSI00100DTO) As OSI00100DTO Implements IOSI00100Service.Svc_R_GetRecord
        Dim loEx As New R_Common.R_Exception
        Dim loCls As New OSI00100CLS
        Dim loRtn As OSI00100DTO = Nothing

        Try
            ' A failure here leaves loRtn as Nothing, but the throw below keeps that Nothing from
            ' reaching the caller.
            loRtn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class

''' <summary>
''' These endpoints return raw WCF Messages built from byte-array chunks rather than typed DTO
''' lists.
''' </summary>
Public Class OSI00100StreamingService
    Implements IOSI00100StreamingService

    Public Function GetCmbProperty() As Message Implements IOSI00100StreamingService.GetCmbProperty
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00100Back.OSI00100CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00100Common.OSI00100CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00100DTO

        Try
            With loParam
                ' Inputs come from the streaming context, not parameters, so the client must set
                ' CCOMPANY_ID and CUSER_LOGIN there before calling.
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")
            End With

            loListReturn = loCls.GetCmbProperty(loParam)
            ' A Nothing list skips chunking and the method returns a Nothing Message; an empty
            ' list is still chunked and sent.
            If loListReturn IsNot Nothing Then
                ' Converts the DTO list into a list of byte arrays sized by the shared CHUNK_SIZE,
                ' which WriteToMessage then writes as one sequence.
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                ' The name string matches this operation's name; each streaming method passes its
                ' own.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function GetVendorList() As Message Implements IOSI00100StreamingService.GetVendorList
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00100Back.OSI00100CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00100Common.OSI00100CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00100DTO

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                ' This list is keyed by company, property and filter text; unlike GetCmbProperty,
                ' CUSER_LOGIN is not read.
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFILTER = R_Utility.R_GetStreamingContext("CFILTER")
            End With

            loListReturn = loCls.GetVendorList(loParam)
            If loListReturn IsNot Nothing Then
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetVendorList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function GetProductList() As Message Implements IOSI00100StreamingService.GetProductList
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00100Back.OSI00100CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00100Common.OSI00100CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00100DTO

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                ' CVENDOR_ID is read in place of CFILTER, so this list is keyed by company,
                ' property and vendor ID.
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
            End With

            loListReturn = loCls.GetProductList(loParam)
            If loListReturn IsNot Nothing Then
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetProductList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class
