Imports IXVEVIKBack

Namespace BFM00300Back

    ''' <summary>A time slot (CSTART_TIME to CEND_TIME, HH:mm) by which a venue is booked.</summary>
    Public Class BFM00305DTO
        ''' <summary>
        ''' Start time is part of the key, so two slots of one venue cannot start at the same time.
        ''' </summary>
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CVENUE_CODE As String
        Public Property CSTART_TIME As String
        Public Property CEND_TIME As String
    End Class

    Public Class BFM00305CLS

        ''' <summary>
        ''' CSTART_TIME is in the key, so R_Save's UPDATE can only change CEND_TIME. Moving a start
        ''' means deleting the slot and inserting a new one.
        ''' </summary>
        Private Const BY_KEY As String =
            "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE AND CVENUE_CODE = @CVENUE_CODE AND CSTART_TIME = @CSTART_TIME"
        Private Const SELECT_RECORD As String = "SELECT CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CSTART_TIME, CEND_TIME FROM BF_VENUE_SLOT " & BY_KEY

        Public Function R_GetRecord(poEntity As BFM00305DTO) As BFM00305DTO
            Return DbHelper.GetRecord(Of BFM00305DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00305DTO, poCRUDMode As eCRUDMode) As BFM00305DTO
            ' Only CEND_TIME is updated; the four key columns stay as they are.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO BF_VENUE_SLOT (CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CSTART_TIME, CEND_TIME) " &
                "VALUES (@CPROPERTY_ID, @CFACILITY_CODE, @CVENUE_CODE, @CSTART_TIME, @CEND_TIME)",
                "UPDATE BF_VENUE_SLOT SET CEND_TIME = @CEND_TIME " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BFM00305DTO)
            ' Deletes without looking at bookings; cekEnabledAddEdit is the separate check for
            ' that.
            DbHelper.Execute("DELETE FROM BF_VENUE_SLOT " & BY_KEY, poEntity)
        End Sub

        ''' <summary>Whether the venue's slots may be added or changed: not while it has bookings to come (NEW or OPEN).</summary>
        Public Function cekEnabledAddEdit(poEntity As BFM00305DTO) As Boolean
            ' NOT EXISTS yields true only when the venue has no NEW or OPEN booking on any date.
            ' CANCELLED and other statuses do not block.
            Return Scalar(Of Boolean)(
                "SELECT NOT EXISTS (SELECT 1 FROM BF_BOOKING WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE " &
                "AND CVENUE_CODE = @CVENUE_CODE AND CSTATUS IN ('NEW', 'OPEN')) AS VALUE", poEntity)
        End Function

    End Class

End Namespace
