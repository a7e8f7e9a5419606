Imports IXVEVIKBack

Namespace BFM00300Back

    ''' <summary>A venue of a facility; a free one (LFREE_FACILITY) is booked without a fee, at most NMAX_CHOOSE_SLOT_TIME slots at a time.</summary>
    Public Class BFM00303DTO
        ''' <summary>
        ''' CLANG_ID is not in COLUMNS or in any statement of this class.
        ''' </summary>
        Public Property CLANG_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CVENUE_CODE As String
        Public Property CVENUE_NAME As String
        Public Property LFREE_FACILITY As Boolean
        Public Property NMAX_CHOOSE_SLOT_TIME As Integer
        Public Property LACTIVE As Boolean
    End Class

    Public Class BFM00303CLS

        ''' <summary>
        ''' The same three-column key also filters BF_BOOKING in checkHasTransaction, so BF_BOOKING
        ''' must carry these column names.
        ''' </summary>
        Private Const BY_KEY As String = "CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE AND CVENUE_CODE = @CVENUE_CODE"
        ''' <summary>
        ''' COLUMNS is both the SELECT list and the INSERT column list. The INSERT's VALUES must
        ''' therefore keep this exact order.
        ''' </summary>
        Private Const COLUMNS As String = "CPROPERTY_ID, CFACILITY_CODE, CVENUE_CODE, CVENUE_NAME, LFREE_FACILITY, NMAX_CHOOSE_SLOT_TIME, LACTIVE"

        Public Function R_GetRecord(poEntity As BFM00303DTO) As BFM00303DTO
            Return DbHelper.GetRecord(Of BFM00303DTO)("SELECT " & COLUMNS & " FROM BF_VENUE WHERE " & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00303DTO, poCRUDMode As eCRUDMode) As BFM00303DTO
            ' The UPDATE leaves the three key columns out of SET, so a venue cannot move to
            ' another facility or code through R_Save.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, "SELECT " & COLUMNS & " FROM BF_VENUE WHERE " & BY_KEY,
                "INSERT INTO BF_VENUE (" & COLUMNS & ") VALUES (@CPROPERTY_ID, @CFACILITY_CODE, @CVENUE_CODE, @CVENUE_NAME, @LFREE_FACILITY, @NMAX_CHOOSE_SLOT_TIME, @LACTIVE)",
                "UPDATE BF_VENUE SET CVENUE_NAME = @CVENUE_NAME, LFREE_FACILITY = @LFREE_FACILITY, NMAX_CHOOSE_SLOT_TIME = @NMAX_CHOOSE_SLOT_TIME, " &
                "LACTIVE = @LACTIVE WHERE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BFM00303DTO)
            ' Deletes the venue row only; its slots in BF_VENUE_SLOT and its bookings are not
            ' touched here.
            DbHelper.Execute("DELETE FROM BF_VENUE WHERE " & BY_KEY, poEntity)
        End Sub

        ''' <summary>Activates (LACTIVE true) or deactivates the venue; refuses one already in that status.</summary>
        Public Sub doActiveProcess3(poEntity As BFM00303DTO)
            ' Works the same way as BFM00300CLS.doActiveProcess: poEntity.LACTIVE is the wanted
            ' status, and BY_KEY picks the venue.
            SetActive("BF_VENUE", BY_KEY, poEntity, poEntity.LACTIVE)
        End Sub

        ''' <summary>How many bookings the venue has had, of any status.</summary>
        Public Function checkHasTransaction(poEntity As BFM00303DTO) As Integer
            ' Unlike BFM00300CLS.checkRebookingFacility, there is no status filter. A venue with
            ' only cancelled bookings still gives a count above 0.
            Return Scalar(Of Integer)("SELECT COUNT(*) AS VALUE FROM BF_BOOKING WHERE " & BY_KEY, poEntity)
        End Function

        ''' <summary>A new free venue of the property: active, with the property's slot limit from its booking parameters.</summary>
        Public Function defaultValueFreeFacility(pcPropertyId As String) As BFM00303DTO
            ' A SELECT without FROM yields exactly one row, so (0) always finds it. IFNULL turns a
            ' property with no BF_PARAMETER row into 0 slots. CVENUE_CODE and CVENUE_NAME are not
            ' selected, so the caller fills them in.
            Return DbHelper.Query(Of BFM00303DTO)(
                "SELECT @CPROPERTY_ID AS CPROPERTY_ID, 1 AS LFREE_FACILITY, 1 AS LACTIVE, " &
                "IFNULL((SELECT NMAX_CHOOSE_SLOT_TIME FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID), 0) AS NMAX_CHOOSE_SLOT_TIME",
                New BFM00303DTO With {.CPROPERTY_ID = pcPropertyId})(0)
        End Function

        Public Function getVenueList(poEntity As BFM00303DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' Lists all the facility's venues, active or not, unlike BFM00304CLS.getCmbVenueList4.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT " & COLUMNS & " FROM BF_VENUE WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE ORDER BY CVENUE_CODE", poEntity)
        End Function

    End Class

End Namespace
