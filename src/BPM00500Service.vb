' Exposes BPM00500 record operations and five streamed list queries as service calls, handing each
' one to a new BPM00500CLS. Every method follows one pattern: it runs the business call inside
' Try, collects any exception into a local R_Exception, then calls
' ConvertAndThrowToServiceExceptionIfErrors so failures reach the client as a service exception.
' The streaming methods read their filter values from the streaming context instead of parameters.
' They split the DTO list into byte chunks sized by R_BackGlobalVar.CHUNK_SIZE and wrap the chunks
' in a Message labelled with the operation's name.
Imports R_BackEnd
Imports BPM00500Back
Imports R_Common
Imports BPM00500Common

''' <summary>
''' Keeps no state between calls, because each method builds its own exception collector and
''' business object.
''' </summary>
Public Class BPM00500Service
    Implements IBPM00500Service

    Public Sub Svc_R_Delete(poEntity As BPM00500Back.BPM00500DTO) Implements IBPM00500Service.Svc_R_Delete

        ' Errors are gathered here instead of propagating, so the conversion step after the Try
        ' block is the one place where the client-facing exception is raised.
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Try
            loCls.R_Delete(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Runs on every path; when nothing was added it returns normally and the delete is
        ' complete.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
    End Sub

    Public Function Svc_R_GetRecord(poEntity As BPM00500Back.BPM00500DTO) As BPM00500Back.BPM00500DTO Implements IBPM00500Service.Svc_R_GetRecord
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS
        ' Stays Nothing if R_GetRecord fails, but the throw below stops that Nothing from being
        ' returned.
        Dim lcRtn As BPM00500DTO = Nothing

        Try
            lcRtn = loCls.R_GetRecord(poEntity)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return lcRtn
    End Function

    Public Function Svc_R_Save(poEntity As BPM00500Back.BPM00500DTO, poCRUDMode As R_Common.eCRUDMode) As BPM00500Back.BPM00500DTO Implements IBPM00500Service.Svc_R_Save
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS
        Dim lcRtn As BPM00500DTO = Nothing

        Try
            ' poCRUDMode is passed through unchanged, so the business layer alone decides how the
            ' save is handled.
            lcRtn = loCls.R_Save(poEntity, poCRUDMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        ' Reached only when no exception was collected.
        Return lcRtn
    End Function

End Class

''' <summary>
''' Sends read-only lists as streamed Messages. Inputs arrive through the context keys CCOMPANY_ID
''' and, for two methods, CAPPROVAL_CODE, so the client sets them before calling.
''' </summary>
Public Class BPM00500StreamingService
    Implements IBPM00500StreamingService

    Public Function GetActivityApprovalList() As System.ServiceModel.Channels.Message Implements IBPM00500StreamingService.GetActivityApprovalList
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Dim loData As List(Of BPM00500StreamDTO)
        Dim larrByte As List(Of Byte())
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyID As String

        Try
            ' The company ID comes from the streaming context, which is why the operation takes no
            ' parameters.
            lcCompanyID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))

            loData = loCls.GetActivityApprovalList(lcCompanyID)

            ' If the business layer returns Nothing, nothing is chunked and the method returns a
            ' Nothing Message without raising an error.
            If loData IsNot Nothing Then

                ' Turns the DTO list into a sequence of byte arrays sized by CHUNK_SIZE, ready for
                ' streaming.
                larrByte = R_Utility.R_GetChunkData(Of BPM00500StreamDTO)(loData, R_BackGlobalVar.CHUNK_SIZE)
                ' The second argument labels the message with this operation's name.
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(larrByte.AsEnumerable(), "GetActivityApprovalList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function GetActivityApprovalUserList() As System.ServiceModel.Channels.Message Implements IBPM00500StreamingService.GetActivityApprovalUserList
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Dim loData As List(Of BPM00500StreamDTO)
        Dim larrByte As List(Of Byte())
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyID As String
        Dim lcApprovalCode As String

        Try
            lcCompanyID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            ' Both context keys are read before the query; the approval code narrows the user
            ' list.
            lcApprovalCode = CStr(R_Utility.R_GetStreamingContext("CAPPROVAL_CODE"))

            loData = loCls.GetActivityApprovalUserList(lcCompanyID,
                                                    lcApprovalCode)

            If loData IsNot Nothing Then

                larrByte = R_Utility.R_GetChunkData(Of BPM00500StreamDTO)(loData, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(larrByte.AsEnumerable(), "GetActivityApprovalUserList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function GetCmbApprovalList() As System.ServiceModel.Channels.Message Implements IBPM00500StreamingService.GetCmbApprovalList
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Dim loData As List(Of BPM00500StreamDTO)
        Dim larrByte As List(Of Byte())
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyID As String

        Try
            lcCompanyID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))

            ' Same chunk-and-wrap flow as the other streaming methods, filtered by company only.
            loData = loCls.GetCmbApprovalList(lcCompanyID)

            If loData IsNot Nothing Then

                larrByte = R_Utility.R_GetChunkData(Of BPM00500StreamDTO)(loData, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(larrByte.AsEnumerable(), "GetCmbApprovalList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function GetMultipleAssignmentList() As System.ServiceModel.Channels.Message Implements IBPM00500StreamingService.GetMultipleAssignmentList
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Dim loData As List(Of BPM00500StreamDTO)
        Dim larrByte As List(Of Byte())
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyID As String
        Dim lcApprovalCode As String

        Try
            lcCompanyID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))
            ' Like GetActivityApprovalUserList, this needs both company and approval code from the
            ' context.
            lcApprovalCode = CStr(R_Utility.R_GetStreamingContext("CAPPROVAL_CODE"))

            loData = loCls.GetMultipleAssignmentList(lcCompanyID,
                                                    lcApprovalCode)

            If loData IsNot Nothing Then

                larrByte = R_Utility.R_GetChunkData(Of BPM00500StreamDTO)(loData, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(larrByte.AsEnumerable(), "GetMultipleAssignmentList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

    Public Function GetCmbUserList() As System.ServiceModel.Channels.Message Implements IBPM00500StreamingService.GetCmbUserList
        Dim loEx As New R_Exception
        Dim loCls As New BPM00500CLS

        Dim loData As List(Of BPM00500StreamDTO)
        Dim larrByte As List(Of Byte())
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing
        Dim lcCompanyID As String

        Try
            lcCompanyID = CStr(R_Utility.R_GetStreamingContext("CCOMPANY_ID"))

            ' Filtered by company only.
            loData = loCls.GetCmbUserList(lcCompanyID)

            If loData IsNot Nothing Then

                larrByte = R_Utility.R_GetChunkData(Of BPM00500StreamDTO)(loData, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(larrByte.AsEnumerable(), "GetCmbUserList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loReturn
    End Function

End Class
