Imports R_Common
Imports R_BackEnd
Imports TelerikMenuBackCls

''' <summary>
''' Streams menu rows as chunked Messages; inputs come from the streaming context because neither
''' read takes parameters.
''' </summary>
Public Class MenuStreamingService
    Implements IMenuStreamingService

    Public Function getMenu() As System.ServiceModel.Channels.Message Implements IMenuStreamingService.getMenu
        Dim loEx As New R_Exception
        Dim loCls As New MenuCls
        Dim lcChunkData As List(Of Byte())
        Dim loResultMessage As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of MenuDTOnon)
        Dim loPar As New MenuDTOnon

        Try
            ' CCOMPANY_ID is the only filter that getMenu sets on loPar.
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loResult = loCls.getMenu(loPar)
            ' When getMenu returns Nothing, loResultMessage stays Nothing, and that is what the
            ' caller receives.
            If loResult IsNot Nothing Then
                ' Serialises the MenuDTOnon list into byte chunks sized by
                ' R_BackGlobalVar.CHUNK_SIZE.
                lcChunkData = R_Utility.R_GetChunkData(Of MenuDTOnon)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                ' The operation name passed with the chunks matches this method's name.
                loResultMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getMenu")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResultMessage
    End Function

    Public Function getMenuAccess() As System.ServiceModel.Channels.Message Implements IMenuStreamingService.getMenuAccess
        Dim loEx As New R_Exception
        Dim loCls As New MenuCls
        Dim lcChunkData As List(Of Byte())
        Dim loResultMessage As System.ServiceModel.Channels.Message = Nothing
        Dim loResult As List(Of MenuDTOnon)
        Dim loPar As New MenuDTOnon

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            ' getMenuAccess adds CUSER_ID, so its rows depend on both company and user, unlike
            ' getMenu.
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)
            loResult = loCls.getMenuAccess(loPar)
            ' Same Nothing handling as getMenu: no list yields a Nothing message.
            If loResult IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of MenuDTOnon)(loResult, R_BackGlobalVar.CHUNK_SIZE)
                loResultMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getMenuAccess")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Called after the Try, so a fault thrown here is not caught by the Catch above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResultMessage
    End Function

    ''' <summary>Only names MenuDTOnon in the contract's metadata; it does nothing.</summary>
    Public Sub Dummy(poPar As List(Of MenuDTOnon)) Implements IMenuStreamingService.Dummy
    End Sub

End Class
