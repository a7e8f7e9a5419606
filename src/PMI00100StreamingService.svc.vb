' Streams the package module's lookup lists (categories, positions, properties, towers) and its
' header, detail and report rows. Every operation reads its inputs from the streaming context and
' calls the matching PMI00100CLS method. It then chunks the returned list into byte arrays with
' R_GetChunkData and wraps them in a Message named after the operation. Calls keep nothing between
' them, since each creates its own business object and R_Exception. Exceptions from reading
' context, querying or chunking are collected in the Catch and rethrown as a service exception
' after the Try, and a Nothing list gives a Nothing message without error.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PMI00100Common
Imports PMI00100Back


Public Class PMI00100StreamingService
    Implements IPMI00100StreamingService


    ''' <summary>
    ''' The category and position lookups take only the language id, passed as a bare string rather
    ''' than a request DTO.
    ''' </summary>
    Public Function GetCmbPackageCategory() As System.ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetCmbPackageCategory
        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of ComboBoxDTO)
        Dim lcCLANG_ID As String

        loPMI00100Cls = New PMI00100CLS()

        Try
            lcCLANG_ID = ""
            lcCLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            larrEntity = loPMI00100Cls.GetCmbPackageCategory(lcCLANG_ID)


            ' An empty list still passes this check and is streamed. Only Nothing skips it and
            ' leaves loRtn as Nothing.
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbPackageCategory")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call must stay outside the Try, because inside it the throw would be caught by the
        ' same Catch and pushed back into loEx.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' Follows the same flow as GetCmbPackageCategory and differs only in the PMI00100CLS method
    ''' called and the stream label.
    ''' </summary>
    Public Function GetCmbPackagePosition() As System.ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetCmbPackagePosition
        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of ComboBoxDTO)
        Dim lcCLANG_ID As String

        loPMI00100Cls = New PMI00100CLS()

        Try
            lcCLANG_ID = ""
            lcCLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            larrEntity = loPMI00100Cls.GetCmbPackagePosition(lcCLANG_ID)


            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbPackagePosition")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn
    End Function

    ''' <summary>
    ''' Builds its request from company and the CUSER_LOGIN key. The PAT00100 streaming service
    ''' reads a CUSER_ID key for its user instead.
    ''' </summary>
    Function GetCmbProperty() As ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetCmbProperty

        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00100CommonDTO)
        Dim loRequest As PMI00100DTO
        loPMI00100Cls = New PMI00100CLS()
        loRequest = New PMI00100DTO

        Try

            With loRequest
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
                .CUSER_LOGIN = CType(R_Utility.R_GetStreamingContext("CUSER_LOGIN"), String)
            End With


            larrEntity = loPMI00100Cls.GetCmbProperty(loRequest)


            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbProperty")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Detail rows are fetched by reference number alone, with no company or property passed to the
    ''' business call.
    ''' </summary>
    Function GetGridDetailList() As ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetGridDetailList

        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00100CommonDTO)
        Dim lcREFERENCE_NO As String

        loPMI00100Cls = New PMI00100CLS()

        Try
            lcREFERENCE_NO = ""
            ' The package's reference number comes from the CREFERENCE_NO key.
            lcREFERENCE_NO = CType(R_Utility.R_GetStreamingContext("CREFERENCE_NO"), String)
            larrEntity = loPMI00100Cls.GetGridDetailList(lcREFERENCE_NO)


            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetGridDetailList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' The filter carries tower and date ranges as From/To pairs that pass through unchanged.
    ''' Nothing here checks that a From value sorts before its To value. Dates stay strings, so
    ''' their format is whatever the context holds.
    ''' </summary>
    Function GetGridHeaderList() As ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetGridHeaderList

        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00100CommonDTO)
        Dim loRequest As PMI00100DTO
        loPMI00100Cls = New PMI00100CLS()
        loRequest = New PMI00100DTO

        Try

            With loRequest
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CFROM_TOWER = CType(R_Utility.R_GetStreamingContext("CFROM_TOWER"), String)
                .CTO_TOWER = CType(R_Utility.R_GetStreamingContext("CTO_TOWER"), String)
                .CFROM_DATE = CType(R_Utility.R_GetStreamingContext("CFROM_DATE"), String)
                .CTO_DATE = CType(R_Utility.R_GetStreamingContext("CTO_DATE"), String)
                .CTRX_STATUS_CODE = CType(R_Utility.R_GetStreamingContext("CTRX_STATUS_CODE"), String)
                ' If the context yields Nothing, CType gives False. Text that is not a Boolean
                ' makes CType throw, and the Catch turns that into a service exception.
                .LUSE_DATE = CType(R_Utility.R_GetStreamingContext("LUSE_DATE"), Boolean)
                .CDATE_OPTION = CType(R_Utility.R_GetStreamingContext("CDATE_OPTION"), String)
            End With


            ' Every key read above shares this Try, so one bad value stops the query from running
            ' at all.
            larrEntity = loPMI00100Cls.GetGridHeaderList(loRequest)

            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetGridHeaderList")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Reads the same nine context keys as GetGridHeaderList and differs only in the business
    ''' method called and the stream label. A filter added to one of the two blocks is not seen by
    ''' the other.
    ''' </summary>
    Function getPackageInReport() As ServiceModel.Channels.Message Implements IPMI00100StreamingService.getPackageInReport

        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00100CommonDTO)
        Dim loRequest As PMI00100DTO
        loPMI00100Cls = New PMI00100CLS()
        loRequest = New PMI00100DTO

        Try

            With loRequest
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
                .CFROM_TOWER = CType(R_Utility.R_GetStreamingContext("CFROM_TOWER"), String)
                .CTO_TOWER = CType(R_Utility.R_GetStreamingContext("CTO_TOWER"), String)
                .CFROM_DATE = CType(R_Utility.R_GetStreamingContext("CFROM_DATE"), String)
                .CTO_DATE = CType(R_Utility.R_GetStreamingContext("CTO_DATE"), String)
                .CTRX_STATUS_CODE = CType(R_Utility.R_GetStreamingContext("CTRX_STATUS_CODE"), String)
                .LUSE_DATE = CType(R_Utility.R_GetStreamingContext("LUSE_DATE"), Boolean)
                .CDATE_OPTION = CType(R_Utility.R_GetStreamingContext("CDATE_OPTION"), String)
            End With


            larrEntity = loPMI00100Cls.getPackageInReport(loRequest)

            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                ' The label "getPackageInReport" keeps the lowercase first letter of the method
                ' name and is distinct from the header grid's label, although both carry
                ' PMI00100CommonDTO rows.
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "getPackageInReport")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function


    ''' <summary>
    ''' The tower lookup takes only the property id, converted to String before the call.
    ''' </summary>
    Function GetCmbTower() As ServiceModel.Channels.Message Implements IPMI00100StreamingService.GetCmbTower

        Dim loEx As New R_Exception
        Dim loPMI00100Cls As PMI00100CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of ComboBoxDTO)
        Dim lcPROPERTY_ID As String

        loPMI00100Cls = New PMI00100CLS()

        Try
            lcPROPERTY_ID = ""
            lcPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)
            larrEntity = loPMI00100Cls.GetCmbTower(lcPROPERTY_ID)


            ' An empty tower list is still streamed, while Nothing returns Nothing without raising
            ' an error.
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbTower")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

End Class
