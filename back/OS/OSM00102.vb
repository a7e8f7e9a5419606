Imports IXVEVIKBack

Namespace OSM00100Back

    ''' <summary>Vendor CVENDOR_ID of a property: its name and whether it is active.</summary>
    Public Class OSM00102DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVENDOR_ID As String
        Public Property CVENDOR_NAME As String
        ''' <summary>
        ''' Both the insert and the update write LACTIVE, so R_Save is the way a vendor is switched
        ''' on or off.
        ''' </summary>
        Public Property LACTIVE As Boolean
    End Class

    Public Class OSM00102CLS

        ''' <summary>
        ''' Without an alias, this one clause keys the select, update and delete of VENDOR.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID"
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CVENDOR_NAME, LACTIVE FROM VENDOR " & BY_KEY

        Public Function R_GetRecord(poEntity As OSM00102DTO) As OSM00102DTO
            Return DbHelper.GetRecord(Of OSM00102DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' Company, property and vendor id identify the row; the update can change only the name
        ''' and LACTIVE.
        ''' </summary>
        Public Function R_Save(poEntity As OSM00102DTO, poCRUDMode As eCRUDMode) As OSM00102DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO VENDOR (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CVENDOR_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVENDOR_ID, @CVENDOR_NAME, @LACTIVE)",
                "UPDATE VENDOR SET CVENDOR_NAME = @CVENDOR_NAME, LACTIVE = @LACTIVE " & BY_KEY)
        End Function

        ''' <summary>
        ''' Deletes only the VENDOR row. Rows of the same vendor in VENDOR_SETUP, VENDOR_PRODUCT,
        ''' VENDOR_DAY_OFF and VENDOR_USER are not touched by this statement.
        ''' </summary>
        Public Sub R_Delete(poEntity As OSM00102DTO)
            DbHelper.Execute("DELETE FROM VENDOR " & BY_KEY, poEntity)
        End Sub

        ''' <summary>The server's date and time, for a company that exists.</summary>
        Public Function getDateTimeServer(pcCompId As String) As DateTime
            DbHelper.GetRecord(Of OSM00102DTO)("SELECT CCOMPANY_ID FROM COMPANY WHERE CCOMPANY_ID = @CCOMPANY_ID", New OSM00102DTO With {.CCOMPANY_ID = pcCompId})
            ' The returned value is DateTime.Now of the process running this class, not a time
            ' read from the database.
            Return DateTime.Now
        End Function

    End Class

End Namespace
