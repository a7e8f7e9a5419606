Imports IXVEVIKBack

Namespace BFM00300Common

    ''' <summary>
    ''' Holds a code-and-name pair for the payment-method and property combos here, and for the
    ''' active-facility combo in BFM00302CLS.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the facility master's lists: facilities, icons, booking fees, venues, and a venue's days and slots.</summary>
    Public Class BFM00300CommonDTO
        ''' <summary>
        ''' One row shape serves many lists, and each query selects only its own columns. For
        ''' example, getViewList4 gives just CBOOKING_DATE and NBOOKING_COUNT, and getDailyList4
        ''' gives the slot times with their booking.
        ''' </summary>
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CFACILITY_NAME As String
        Public Property CICON_CODE As String
        Public Property CICON_NAME As String
        Public Property CPAYMENT_METHOD As String
        Public Property CPAYMENT_METHOD_NAME As String
        Public Property NVAT_PERCENTAGE As Decimal
        Public Property LACTIVE As Boolean
        Public Property CFEE_TYPE As String
        Public Property CFEE_TYPE_NAME As String
        Public Property NFEE_AMOUNT As Decimal
        Public Property CVENUE_CODE As String
        Public Property CVENUE_NAME As String
        Public Property LFREE_FACILITY As Boolean
        Public Property NMAX_CHOOSE_SLOT_TIME As Integer
        Public Property CBOOKING_DATE As String
        Public Property NBOOKING_COUNT As Integer
        Public Property CBOOKING_START_TIME As String
        Public Property CBOOKING_END_TIME As String
        Public Property CBOOKING_NO As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CSTATUS As String
        Public Property CSTATUS_NAME As String
    End Class

End Namespace

Namespace BFM00300Back

    ''' <summary>A facility of property CPROPERTY_ID; CPAYMENT_METHOD is a code of class BF_PAYMENT_METHOD.</summary>
    Public Class BFM00300DTO
        ''' <summary>
        ''' CCOMPANY_ID and CUSER_ID are not BF_FACILITY columns in any statement here. CLANG_ID is
        ''' read only by getFacilityList's code-list join.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CFACILITY_NAME As String
        Public Property CICON_CODE As String
        Public Property CPAYMENT_METHOD As String
        Public Property NVAT_PERCENTAGE As Decimal
        Public Property LACTIVE As Boolean
    End Class

    Public Class BFM00300CLS

        ''' <summary>
        ''' The text ends in a space and has no WHERE, so callers append "WHERE " &amp; BY_KEY to
        ''' it.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, CICON_CODE, CPAYMENT_METHOD, NVAT_PERCENTAGE, LACTIVE FROM BF_FACILITY "
        ''' <summary>
        ''' The column names are unqualified, so the same key also filters BF_BOOKING in
        ''' checkRebookingFacility. That works because BF_BOOKING carries the same two columns.
        ''' </summary>
        Private Const BY_KEY As String = "CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE"

        Public Function R_GetRecord(poEntity As BFM00300DTO) As BFM00300DTO
            Return DbHelper.GetRecord(Of BFM00300DTO)(SELECT_RECORD & "WHERE " & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00300DTO, poCRUDMode As eCRUDMode) As BFM00300DTO
            ' The UPDATE sets every column except the two key columns, so a facility's property
            ' and code cannot change through R_Save.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & "WHERE " & BY_KEY,
                "INSERT INTO BF_FACILITY (CPROPERTY_ID, CFACILITY_CODE, CFACILITY_NAME, CICON_CODE, CPAYMENT_METHOD, NVAT_PERCENTAGE, LACTIVE) " &
                "VALUES (@CPROPERTY_ID, @CFACILITY_CODE, @CFACILITY_NAME, @CICON_CODE, @CPAYMENT_METHOD, @NVAT_PERCENTAGE, @LACTIVE)",
                "UPDATE BF_FACILITY SET CFACILITY_NAME = @CFACILITY_NAME, CICON_CODE = @CICON_CODE, CPAYMENT_METHOD = @CPAYMENT_METHOD, " &
                "NVAT_PERCENTAGE = @NVAT_PERCENTAGE, LACTIVE = @LACTIVE WHERE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BFM00300DTO)
            ' Deletes only the facility row. Its fees, venues, slots and bookings sit in their own
            ' tables, and this statement does not touch them.
            DbHelper.Execute("DELETE FROM BF_FACILITY WHERE " & BY_KEY, poEntity)
        End Sub

        ''' <summary>Activates (LACTIVE true) or deactivates the facility; refuses one already in that status.</summary>
        Public Sub doActiveProcess(poEntity As BFM00300DTO)
            ' The wanted status is poEntity.LACTIVE itself, so the caller sets it to the target
            ' before calling. BFM00303CLS.doActiveProcess3 calls the same SetActive for venues.
            SetActive("BF_FACILITY", BY_KEY, poEntity, poEntity.LACTIVE)
        End Sub

        ''' <summary>Gives the facility the icon CICON_CODE, which must exist.</summary>
        Public Sub doUpdateIconCode(poEntity As BFM00300DTO)
            ' One row comes back per matching icon, so a count of 0 means the code is unknown.
            ' Because this check runs first, a bad code leaves the facility unchanged.
            If DbHelper.Query(Of BFValue(Of Integer))("SELECT 1 AS VALUE FROM BF_ICON WHERE CICON_CODE = @CICON_CODE", poEntity).Count = 0 Then
                Throw New Exception("Icon not found.")
            End If
            ' A result of 0 from this UPDATE is treated as "no facility matches BY_KEY", and the
            ' method throws.
            If DbHelper.Execute("UPDATE BF_FACILITY SET CICON_CODE = @CICON_CODE WHERE " & BY_KEY, poEntity) = 0 Then Throw New Exception("Record not found.")
        End Sub

        ''' <summary>The VAT percentage of the property's booking parameters; 0 while it has none.</summary>
        Public Function getDefaultVATPercentage(pcPropertyId As String) As Decimal
            ' Reads NVAT_PERCENTAGE from BF_PARAMETER, the table that BFM00100CLS saves, using the
            ' property id alone.
            Return Scalar(Of Decimal)("SELECT NVAT_PERCENTAGE AS VALUE FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>How many bookings of the facility are still to come (NEW or OPEN): they must be booked again if it changes.</summary>
        Public Function checkRebookingFacility(poEntity As BFM00300DTO) As Integer
            ' Counts over every venue of the facility. CANCELLED and any other status outside the
            ' IN list are left out. For example, bookings that are NEW, OPEN and CANCELLED give 2.
            Return Scalar(Of Integer)("SELECT COUNT(*) AS VALUE FROM BF_BOOKING WHERE " & BY_KEY & " AND CSTATUS IN ('NEW', 'OPEN')", poEntity)
        End Function

        Public Function GetCmbPaymentMethod(pcLangId As String) As List(Of BFM00300Common.ComboBoxDTO)
            ' Uses code class BF_PAYMENT_METHOD, the same class getFacilityList joins to name each
            ' facility's method.
            Return DbHelper.CodeList(Of BFM00300Common.ComboBoxDTO)("BF_PAYMENT_METHOD", pcLangId)
        End Function

        Public Function GetCmbProperty(poEntity As BFM00300DTO) As List(Of BFM00300Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFM00300Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        ''' <summary>The property's facilities with their icon and payment-method names in the language CLANG_ID.</summary>
        Public Function getFacilityList(poEntity As BFM00300DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' The LEFT JOINs keep facilities whose icon is missing from BF_ICON, or whose method
            ' has no name in CLANG_ID. For those rows, CICON_NAME or CPAYMENT_METHOD_NAME come
            ' back without a value.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT F.CPROPERTY_ID, F.CFACILITY_CODE, F.CFACILITY_NAME, F.CICON_CODE, I.CICON_NAME, F.CPAYMENT_METHOD, C.CNAME AS CPAYMENT_METHOD_NAME, " &
                "F.NVAT_PERCENTAGE, F.LACTIVE FROM BF_FACILITY F LEFT JOIN BF_ICON I ON I.CICON_CODE = F.CICON_CODE " &
                "LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'BF_PAYMENT_METHOD' AND C.CCODE = F.CPAYMENT_METHOD " &
                "WHERE F.CPROPERTY_ID = @CPROPERTY_ID ORDER BY F.CFACILITY_CODE", poEntity)
        End Function

        Public Function getIconList(pcLangId As String) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' Returns only code and name, leaving out the base64 images that
            ' BFM00200CLS.getIconList carries.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)("SELECT CICON_CODE, CICON_NAME FROM BF_ICON ORDER BY CICON_CODE", Nothing)
        End Function

        ''' <summary>The venue of BFM00304's keys, with its facility's name (the availability view's heading).</summary>
        Public Function R_GetRecord(poEntity As BFM00304DTO) As BFM00304DTO
            ' Overloads R_GetRecord by parameter type. The inner JOIN means a venue whose facility
            ' row is gone returns no record, and CFACILITY_NAME comes from the facility row.
            Return DbHelper.GetRecord(Of BFM00304DTO)(
                "SELECT V.CPROPERTY_ID, V.CFACILITY_CODE, F.CFACILITY_NAME, V.CVENUE_CODE, V.CVENUE_NAME FROM BF_VENUE V " &
                "JOIN BF_FACILITY F ON F.CPROPERTY_ID = V.CPROPERTY_ID AND F.CFACILITY_CODE = V.CFACILITY_CODE " &
                "WHERE V.CPROPERTY_ID = @CPROPERTY_ID AND V.CFACILITY_CODE = @CFACILITY_CODE AND V.CVENUE_CODE = @CVENUE_CODE", poEntity)
        End Function

    End Class

End Namespace
