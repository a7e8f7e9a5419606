Imports GSM01000Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Streams the approvers of a transaction in a department, an approver's replacements, and the
''' company's users and departments.
''' </summary>
Public Class GSM01020StreamingService
    Implements IGSM01020StreamingService

    Public Function getListAppUser() As System.ServiceModel.Channels.Message Implements IGSM01020StreamingService.getListAppUser
        Dim loEx As New R_Exception
        Dim loCls As New GSM01020Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01020DTO

        Try
            ' Company, department and transaction code together narrow the approvers, and all
            ' three keys must be set in the streaming context under these exact names.
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loPar.CDEPT_CODE = CType(R_Utility.R_GetStreamingContext("CDEPT_CODE"), String)
            loPar.CTRANS_CODE = CType(R_Utility.R_GetStreamingContext("CTRANS_CODE"), String)

            ' The parameter is a GSM01020DTO but the rows are GSM01020UserDTO, and the chunk call
            ' below must name that same row type.
            Dim lcRtn As List(Of GSM01020UserDTO) = loCls.getListAppUser(loPar)

            If lcRtn IsNot Nothing Then
                ' A Nothing list skips this step, so the caller receives a Nothing Message rather
                ' than an empty stream.
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01020UserDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getListAppUser")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Outside the Try so the fault it raises is not caught again by the handler above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function getReplacementList() As System.ServiceModel.Channels.Message Implements IGSM01020StreamingService.getReplacementList
        Dim loEx As New R_Exception
        Dim loCls As New GSM01020Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01020DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loPar.CDEPT_CODE = CType(R_Utility.R_GetStreamingContext("CDEPT_CODE"), String)
            loPar.CTRANS_CODE = CType(R_Utility.R_GetStreamingContext("CTRANS_CODE"), String)
            ' Adds CUSER_ID to the three keys getListAppUser reads; it is the approver whose
            ' replacements are listed.
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            Dim lcRtn As List(Of GSM01020UserDTO) = loCls.getReplacementList(loPar)

            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01020UserDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getReplacementList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Reads only the company, so the user list is not narrowed by department or transaction code.
    ''' </summary>
    Public Function getListUser() As System.ServiceModel.Channels.Message Implements IGSM01020StreamingService.getListUser
        Dim loEx As New R_Exception
        Dim loCls As New GSM01020Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01020DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            Dim lcRtn As List(Of GSM01020UserDTO) = loCls.getListUser(loPar)

            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01020UserDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getListUser")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Also reads only the company id.
    ''' </summary>
    Public Function getDepartment() As System.ServiceModel.Channels.Message Implements IGSM01020StreamingService.getDepartment
        Dim loEx As New R_Exception
        Dim loCls As New GSM01020Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01020DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            ' Department rows come back as GSM01020DeptDTO, so the generic type of the chunk call
            ' changes with them.
            Dim lcRtn As List(Of GSM01020DeptDTO) = loCls.getDepartment(loPar)

            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01020DeptDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' Each stream name matches its own operation name; copying a method without
                ' changing this string would send the wrong name.
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getDepartment")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

End Class
