' Serves the package lookups (category, position, property, tower) and the grid header and detail
' rows as streamed WCF messages. Every operation reads its inputs from the streaming context under
' keys taken from ContextConstant and calls the matching PMI00200CLS method. It then chunks the
' returned list with R_GetChunkData and wraps the chunks in a Message named after the operation.
' The combo lookups return PMI00200ComboBoxDTO items, while property and the grids return
' PMI00200CommonDTO. Each call builds its own business object and R_Exception, raises any
' exception from the Try as a service exception afterwards, and turns a Nothing list into a
' Nothing message.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports PMI00200Common
Imports PMI00200Common.DTO
Imports PMI00200Back


Partial Public Class PMI00200StreamingService
    Implements IPMI00200StreamingService

    ''' <summary>
    ''' Reads the language through ContextConstant.CLANG_ID rather than a literal key, so the key
    ''' name is defined in one place.
    ''' </summary>
    Function GetCmbPackageCategory() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbPackageCategory

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200ComboBoxDTO)
        Dim lcCLANG_ID As String

        loPMI00200Cls = New PMI00200CLS()

        Try
            ' CType to String leaves a Nothing context value as Nothing, and that is what the
            ' business call then receives.
            lcCLANG_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CLANG_ID), String)
            larrEntity = loPMI00200Cls.GetCmbPackageCategory(lcCLANG_ID)


            ' An empty list still produces a message here. Only Nothing leaves loRtn as Nothing.
            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbPackageCategory")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call is kept outside the Try so its throw is not caught by the Catch above and
        ' swallowed back into loEx.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Follows the same path as GetCmbPackageCategory, with only the PMI00200CLS method and the
    ''' stream label changed.
    ''' </summary>
    Function GetCmbPackagePosition() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbPackagePosition

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200ComboBoxDTO)
        Dim lcCLANG_ID As String

        loPMI00200Cls = New PMI00200CLS()

        Try
            lcCLANG_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CLANG_ID), String)
            larrEntity = loPMI00200Cls.GetCmbPackagePosition(lcCLANG_ID)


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
    ''' The property lookup is scoped by company and the CUSER_LOGIN key.
    ''' </summary>
    Function GetCmbProperty() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbProperty

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200CommonDTO)
        Dim loRequest As PMI00200DTO
        loPMI00200Cls = New PMI00200CLS()
        loRequest = New PMI00200DTO

        Try

            With loRequest
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CCOMPANY_ID), String)
                .CUSER_LOGIN = CType(R_Utility.R_GetStreamingContext(ContextConstant.CUSER_LOGIN), String)
            End With


            larrEntity = loPMI00200Cls.GetCmbProperty(loRequest)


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
    ''' Detail rows are keyed by reference number alone.
    ''' </summary>
    Function GetGridDetailList() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetGridDetailList

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200CommonDTO)
        Dim lcREFERENCE_NO As String

        loPMI00200Cls = New PMI00200CLS()

        Try
            ' The package's reference number is read from the CREFERENCE_NO key.
            lcREFERENCE_NO = CType(R_Utility.R_GetStreamingContext(ContextConstant.CREFERENCE_NO), String)
            larrEntity = loPMI00200Cls.GetGridDetailList(lcREFERENCE_NO)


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
    ''' Sends seven From/To ranges (tower, floor, lobby, type, position, category and date) along
    ''' with status, date option, unit group and three flags. Each value passes through unchanged,
    ''' and nothing here checks the order of a pair or fills in a missing end.
    ''' </summary>
    Function GetGridHeaderList() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetGridHeaderList

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200CommonDTO)
        Dim loRequest As PMI00200DTO
        loPMI00200Cls = New PMI00200CLS()
        loRequest = New PMI00200DTO

        Try

            With loRequest
                .CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CCOMPANY_ID), String)
                .CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CPROPERTY_ID), String)
                .CFROM_TOWER = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_TOWER), String)
                .CTO_TOWER = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_TOWER), String)
                .CFROM_FLOOR = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_FLOOR), String)
                .CTO_FLOOR = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_FLOOR), String)
                .CFROM_LOBBY = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_LOBBY), String)
                .CTO_LOBBY = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_LOBBY), String)
                .CFROM_TYPE = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_TYPE), String)
                .CTO_TYPE = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_TYPE), String)
                'untuk Get Data Grid Header Searching nya juga ada filter berdasarkan package Position saat Packing
                .CFROM_POSITION = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_POSITION), String)
                .CTO_POSITION = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_POSITION), String)
                .CFROM_CATEGORY = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_CATEGORY), String)
                .CTO_CATEGORY = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_CATEGORY), String)
                .CFROM_DATE = CType(R_Utility.R_GetStreamingContext(ContextConstant.CFROM_DATE), String)
                .CTO_DATE = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTO_DATE), String)
                .CTRX_STATUS_CODE = CType(R_Utility.R_GetStreamingContext(ContextConstant.CTRX_STATUS_CODE), String)
                ' This is the first of the three Boolean keys converted with CType. A Nothing
                ' value becomes False, and non-Boolean text throws, which the Catch turns into a
                ' service exception.
                .LUSE_DATE = CType(R_Utility.R_GetStreamingContext(ContextConstant.LUSE_DATE), Boolean)
                .CDATE_OPTION = CType(R_Utility.R_GetStreamingContext(ContextConstant.CDATE_OPTION), String)
                ' CUNIT_GROUP is read whatever LFILTER_CUNIT_GROUP holds, because this method does
                ' not tie the two together.
                .CUNIT_GROUP = CType(R_Utility.R_GetStreamingContext(ContextConstant.CUNIT_GROUP), String)
                .LPACKED = CType(R_Utility.R_GetStreamingContext(ContextConstant.LPACKED), Boolean)
                .LFILTER_CUNIT_GROUP = CType(R_Utility.R_GetStreamingContext(ContextConstant.LFILTER_CUNIT_GROUP), Boolean)
            End With


            ' All twenty-one reads above share this Try, so one failing read means the query never
            ' runs.
            larrEntity = loPMI00200Cls.GetGridHeaderList(loRequest)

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
    ''' The tower lookup takes the property id alone.
    ''' </summary>
    Function GetCmbTower() As ServiceModel.Channels.Message Implements IPMI00200StreamingService.GetCmbTower

        Dim loEx As New R_Exception
        Dim loPMI00200Cls As PMI00200CLS
        Dim larrResult As List(Of Byte())
        Dim loRtn As ServiceModel.Channels.Message = Nothing
        Dim larrEntity As List(Of PMI00200ComboBoxDTO)
        Dim lcPROPERTY_ID As String

        loPMI00200Cls = New PMI00200CLS()

        Try
            lcPROPERTY_ID = CType(R_Utility.R_GetStreamingContext(ContextConstant.CPROPERTY_ID), String)
            larrEntity = loPMI00200Cls.GetCmbTower(lcPROPERTY_ID)


            If larrEntity IsNot Nothing Then
                larrResult = R_Utility.R_GetChunkData(larrEntity, R_BackGlobalVar.CHUNK_SIZE)

                loRtn = R_StreamUtility(Of Byte()).WriteToMessage(larrResult.AsEnumerable, "GetCmbTower")
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' When loEx collected nothing, execution continues and returns loRtn, which is Nothing if
        ' the business call returned Nothing.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtn

    End Function

End Class
