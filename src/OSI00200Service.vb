' Exposes the OSI00200 back-end class through a record service and a streaming service.
' GetImageFromStorage forwards a storage ID to a new OSI00200CLS and returns the DTO it gets back.
' The streaming methods read company, property, vendor or filter values from the streaming
' context, fetch a list from the back end, and return it as a chunked WCF Message.
' GetImageFromStorage and the streaming methods each collect exceptions in an R_Exception and
' raise them as a service fault only after the Try block ends. No state is kept between calls.
Imports OSI00200Common
Imports OSI00200Back
Imports R_BackEnd
Imports R_Common
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Public Class OSI00200Service
    Implements IOSI00200Service

    Public Sub Svc_R_Delete(poEntity As OSI00200DTO) Implements IOSI00200Service.Svc_R_Delete
    End Sub

    Public Function Svc_R_GetRecord(poEntity As OSI00200DTO) As OSI00200DTO Implements IOSI00200Service.Svc_R_GetRecord
    End Function

    Public Function Svc_R_Save(poEntity As OSI00200DTO, poCRUDMode As R_Common.eCRUDMode) As OSI00200DTO Implements IOSI00200Service.Svc_R_Save
    End Function

    Public Function GetImageFromStorage(pcStorageId As String) As OSI00200DTO Implements IOSI00200Service.GetImageFromStorage
        Dim loEx As New R_Exception
        Dim loCls As New OSI00200CLS
        ' The new DTO is replaced by the back-end result on success; on failure the throw below
        ' means it is never returned.
        Dim loRtn As New OSI00200DTO

        Try
            loRtn = loCls.GetImageFromStorage(pcStorageId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Raising here, outside the Try, keeps the Catch from swallowing the service fault.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class

Public Class OSI00200StreamingService
    Implements IOSI00200StreamingService

    Public Function GetCmbProperty() As Message Implements IOSI00200StreamingService.GetCmbProperty
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00200Back.OSI00200CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00200Common.OSI00200CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00200DTO

        Try
            ' The method takes no parameters; every input is read from the streaming context, so
            ' the client must set these keys before calling.
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")
            End With

            loListReturn = loCls.GetCmbProperty(loParam)
            ' Only a non-Nothing list is chunked; otherwise the method returns a Nothing Message
            ' without raising an error.
            If loListReturn IsNot Nothing Then
                ' Converts the DTO list into byte arrays sized by the shared CHUNK_SIZE, so the
                ' Message carries a sequence of pieces rather than one block.
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                ' The message is labelled with the operation's own name; the other streaming
                ' methods pass theirs.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function GetCmbVendor() As Message Implements IOSI00200StreamingService.GetCmbVendor
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00200Back.OSI00200CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00200Common.OSI00200CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00200DTO

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                ' Together with CFILTER, this restricts the vendor list to the given company and
                ' property.
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CFILTER = R_Utility.R_GetStreamingContext("CFILTER")
            End With

            loListReturn = loCls.GetCmbVendor(loParam)
            If loListReturn IsNot Nothing Then
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetCmbVendor")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    Public Function GetGridList() As Message Implements IOSI00200StreamingService.GetGridList
        Dim loEx As New R_Common.R_Exception()
        Dim loCls As New OSI00200Back.OSI00200CLS()
        Dim loRtn As Message = Nothing
        Dim loListReturn As List(Of OSI00200Common.OSI00200CommonDTO)
        Dim loRtnTmp As List(Of Byte())
        Dim loParam As New OSI00200DTO

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                ' The grid list is keyed by company, property and vendor ID, with no filter text.
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
            End With

            loListReturn = loCls.GetGridList(loParam)
            If loListReturn IsNot Nothing Then
                loRtnTmp = R_Utility.R_GetChunkData(loListReturn, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loRtnTmp.AsEnumerable(), "GetGridList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function
End Class
