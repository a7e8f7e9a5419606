' Serves a list of programs as a streamed Message, fetching it from a new AccessButtonCls on each
' call. Exceptions are collected into an R_Exception and checked once before returning.
Imports System.ServiceModel
Imports AccessButtonBack
Imports R_Common
Imports R_BackEnd


Public Class AccessButtonService
    Implements IAccessButtonService

    Public Sub Dummy(poPar As List(Of ProgramDTO)) Implements IAccessButtonService.Dummy

    End Sub

    Public Function getProgramList() As ServiceModel.Channels.Message Implements IAccessButtonService.getProgramList
        Dim loEx As New R_Common.R_Exception
        Dim loAccessButtonCls As New AccessButtonBack.AccessButtonCls()
        Dim loResult As ServiceModel.Channels.Message = Nothing

        Try
            Dim loRtn As List(Of ProgramDTO) = loAccessButtonCls.getProgramList()

            ' Unlike the ACM lookups, the ProgramDTO items are written to the message directly
            ' rather than first being chunked into byte arrays.
            loResult = R_Common.R_StreamUtility(Of ProgramDTO).WriteToMessage(loRtn.AsEnumerable(), "getProgramList")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
