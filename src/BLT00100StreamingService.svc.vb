' Exposes the BLT00100 lookup and grid queries as streaming operations that each return a WCF
' Message. Every operation follows one path: read its filter values by key from the streaming
' context, put them into a BLT00100Back.BLT00100DTO or a single property ID string, call the
' same-named method on a fresh BLT00100CLS, then chunk the returned list with R_GetChunkData and
' wrap the chunks with R_StreamUtility.WriteToMessage. Exceptions raised anywhere in that path are
' gathered into an R_Exception and rethrown as a service exception only after the Try block ends.
' No state is kept between calls, so the operations can be called in any order.
Imports System.ServiceModel.Activation
Imports System.ServiceModel
Imports R_BackEnd
Imports R_Common
Imports R_ServiceInterface
Imports BLT00100Common
Imports BLT00100Back

''' <summary>
''' The class has no fields; every local, including the back-end object and the error collector, is
''' created inside each call, so concurrent requests share nothing here.
''' </summary>
Public Class BLT00100StreamingService
    Implements IBLT00100StreamingService

    ''' <summary>
    ''' Filters buildings by the property and user that the caller placed in the streaming context;
    ''' the operation itself takes no parameters.
    ''' </summary>
    Public Function getCmbBuilding() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbBuilding
        ' Collects exceptions instead of letting them leave the Try block, so that every failure
        ' reaches the client through the same conversion step at the end of the method.
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        ' Stays Nothing unless the back-end list is non-null, so a Nothing list with no error
        ' makes the operation return Nothing rather than an empty message.
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            ' Keys are looked up by exact name, so a key the client did not set, or spelled
            ' differently, leaves the DTO field with whatever R_GetStreamingContext yields for a
            ' missing key.
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getCmbBuilding(loData)

            ' Only Nothing is filtered out here; an empty list still goes through chunking and
            ' produces a message.
            If loResult IsNot Nothing Then
                ' The type argument must match the element type of loResult, which is ComboboxDTO
                ' here; the list is split into byte-array pieces sized by
                ' R_BackGlobalVar.CHUNK_SIZE.
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The name passed in is this operation's own name, and the chunk list becomes the
                ' body of the returned Message.
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbBuilding")
            End If

        Catch ex As Exception
            ' This one handler covers the context reads, the back-end call, chunking and message
            ' writing alike.
            loEx.Add(ex)
        End Try

        ' Runs after the Try so that it sees every collected error; if any were added it throws,
        ' and the Return below is reached only on success, e.g. a failing getCmbBuilding call
        ' leaves loReturn Nothing but the client gets the fault, not Nothing.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Same flow as getCmbBuilding, with the building ID added to the filter.
    ''' </summary>
    Public Function getCmbFloor() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbFloor
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getCmbFloor(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbFloor")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Passes only the property ID string to the back end; no user ID is read, unlike the building
    ''' and floor lists.
    ''' </summary>
    Public Function getCmbGender() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbGender
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        ' The empty initial value is always overwritten by the context read before it is used.
        Dim lcPropertyID As String = ""
        Dim loRtn As List(Of Byte())

        Try
            lcPropertyID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = loCls.getCmbGender(lcPropertyID)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbGender")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function getCmbIDType() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbIDType
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim lcPropertyID As String = ""
        Dim loRtn As List(Of Byte())

        Try
            lcPropertyID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = loCls.getCmbIDType(lcPropertyID)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbIDType")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    Public Function getCmbNationality() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbNationality
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim lcPropertyID As String = ""
        Dim loRtn As List(Of Byte())

        Try
            lcPropertyID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = loCls.getCmbNationality(lcPropertyID)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbNationality")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Reads the CCOMPANY_ID context key into the DTO field CCCOMPANY_ID; key and field names
    ''' differ, so both must be kept as they are when editing.
    ''' </summary>
    Public Function getCmbProperty() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        ' The result element type here is BLT00100CommonDTO, not ComboboxDTO, and the chunking
        ' call below is typed to match.
        Dim loResult As List(Of BLT00100Common.BLT00100CommonDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CCCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getCmbProperty(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BLT00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function


    ''' <summary>
    ''' Same single-string pattern as getCmbGender, keyed only on property ID.
    ''' </summary>
    Public Function getCmbRelation() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbRelation
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim lcPropertyID As String = ""
        Dim loRtn As List(Of Byte())

        Try
            lcPropertyID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = loCls.getCmbRelation(lcPropertyID)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbRelation")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function


    ''' <summary>
    ''' Narrows tenants by property, building, floor and unit together with the user ID, all read as
    ''' separate context keys.
    ''' </summary>
    Public Function getCmbTenant() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbTenant
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CFLOOR_ID = R_Utility.R_GetStreamingContext("CFLOOR_ID")
            loData.CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getCmbTenant(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbTenant")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Reads nothing from the streaming context; the back-end call takes no arguments, so the
    ''' result depends only on the back end.
    ''' </summary>
    Public Function getCmbTransStatus() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbTransStatus
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loRtn As List(Of Byte())

        Try
            loResult = loCls.getCmbTransStatus()

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbTransStatus")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Like getCmbTransStatus, takes no filter from the context.
    ''' </summary>
    Public Function getCmbTransType() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbTransType
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.ComboboxDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loRtn As List(Of Byte())

        Try
            loResult = loCls.getCmbTransType()

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of ComboboxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbTransType")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function


    ''' <summary>
    ''' Reads the same four keys as getLookupUnit but calls getCmbUnit on the back end; both return
    ''' BLT00100CommonDTO lists.
    ''' </summary>
    Public Function getCmbUnit() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getCmbUnit
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.BLT00100CommonDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CFLOOR_ID = R_Utility.R_GetStreamingContext("CFLOOR_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getCmbUnit(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BLT00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getCmbUnit")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Builds the main grid filter from fourteen context keys; the client must set all of them,
    ''' because each is read unconditionally.
    ''' </summary>
    Public Function getGridLivingPermitList() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getGridLivingPermitList
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.BLT00100CommonDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            ' Each LALL_ key is read right before its paired ID key, and both are passed to the
            ' back end together; this method does not decide between them.
            loData.LALL_BUILDING = R_Utility.R_GetStreamingContext("LALL_BUILDING")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.LALL_FLOOR = R_Utility.R_GetStreamingContext("LALL_FLOOR")
            loData.CFLOOR_ID = R_Utility.R_GetStreamingContext("CFLOOR_ID")
            loData.LALL_UNIT = R_Utility.R_GetStreamingContext("LALL_UNIT")
            loData.CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            loData.LALL_TENANT = R_Utility.R_GetStreamingContext("LALL_TENANT")
            loData.CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")
            loData.LALL_TRANS_TYPE = R_Utility.R_GetStreamingContext("LALL_TRANS_TYPE")
            loData.CTRANS_TYPE = R_Utility.R_GetStreamingContext("CTRANS_TYPE")
            loData.LALL_TRANS_STATUS = R_Utility.R_GetStreamingContext("LALL_TRANS_STATUS")
            loData.CTRANS_STATUS = R_Utility.R_GetStreamingContext("CTRANS_STATUS")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getGridLivingPermitList(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BLT00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getGridLivingPermitList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function

    ''' <summary>
    ''' Reads unit, tenant and reference number with the property ID; unlike most operations here it
    ''' does not read CUSER_ID.
    ''' </summary>
    Public Function getGridLivingPermitMemberList() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getGridLivingPermitMemberList
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.BLT00100CommonDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CUNIT_ID = R_Utility.R_GetStreamingContext("CUNIT_ID")
            loData.CTENANT_ID = R_Utility.R_GetStreamingContext("CTENANT_ID")
            loData.CREF_NO = R_Utility.R_GetStreamingContext("CREF_NO")

            loResult = loCls.getGridLivingPermitMemberList(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BLT00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getGridLivingPermitMemberList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function


    ''' <summary>
    ''' Same keys as getCmbUnit, routed to the back end's getLookupUnit.
    ''' </summary>
    Public Function getLookupUnit() As System.ServiceModel.Channels.Message Implements IBLT00100StreamingService.getLookupUnit
        Dim loEx As New R_Exception
        Dim loCls As New BLT00100Back.BLT00100CLS

        Dim loResult As List(Of BLT00100Common.BLT00100CommonDTO)
        Dim loReturn As System.ServiceModel.Channels.Message = Nothing

        Dim loData As BLT00100Back.BLT00100DTO = New BLT00100Back.BLT00100DTO
        Dim loRtn As List(Of Byte())

        Try
            loData.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loData.CBUILDING_ID = R_Utility.R_GetStreamingContext("CBUILDING_ID")
            loData.CFLOOR_ID = R_Utility.R_GetStreamingContext("CFLOOR_ID")
            loData.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = loCls.getLookupUnit(loData)

            If loResult IsNot Nothing Then
                loRtn = R_Utility.R_GetChunkData(Of BLT00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loReturn = R_StreamUtility(Of Byte()).WriteToMessage(loRtn, "getLookupUnit")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loReturn
    End Function



End Class
