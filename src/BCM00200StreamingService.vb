' Streams BCM00200 unit and property lists to the client as WCF Messages. Both operations read
' property, company or user filters from the streaming context and query BCM00200Cls. A
' non-Nothing list is turned into CHUNK_SIZE byte chunks and written into the Message. A Nothing
' list leaves the return value Nothing, and exceptions are gathered and rethrown as a service
' exception after the Try.
Imports R_Common
Imports R_BackEnd
Imports System.ServiceModel.Channels
Imports BCM00200Common
Imports BCM00200Back
Public Class BCM00200StreamingService
    Implements IBCM00200StreamingService

    Public Function GetUnitList() As Message Implements IBCM00200StreamingService.GetUnitList
        Dim loGetUnitList As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00200Cls()
        Dim lcBCM00200DTO As New BCM00200DTO
        ' The empty list assigned here is overwritten by the result of GetUnitList, so the Nothing
        ' check below tests the back end's return value.
        Dim lcResult As New List(Of BCM00200CommonDTO)
        Try
            lcBCM00200DTO.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            lcBCM00200DTO.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            lcResult = loCls.GetUnitList(lcBCM00200DTO)

            If lcResult IsNot Nothing Then
                loGetUnitList = R_Utility.R_GetChunkData(lcResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetUnitList.AsEnumerable(), "GetUnitList")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function GetCmbProperty() As Message Implements IBCM00200StreamingService.GetCmbProperty
        Dim loGetPropertyList As List(Of Byte())
        Dim loRtn As Message = Nothing
        Dim lcExc As New R_Exception
        Dim loCls As New BCM00200Cls()
        Dim lcBCM00200DTO As New BCM00200DTO
        Dim lcResult As New List(Of BCM00200CommonDTO)
        Try
            lcBCM00200DTO.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            lcBCM00200DTO.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            ' The operation is exposed as GetCmbProperty, reads the company and user keys, and
            ' delegates to GetPropertyList. The Message it builds is named GetCmbProperty.
            lcResult = loCls.GetPropertyList(lcBCM00200DTO)

            If lcResult IsNot Nothing Then
                loGetPropertyList = R_Utility.R_GetChunkData(lcResult, R_BackEnd.R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(loGetPropertyList.AsEnumerable(), "GetCmbProperty")
            End If

        Catch ex As Exception
            lcExc.Add(ex)
        End Try

        lcExc.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn

    End Function

End Class
