Imports IXVEVIKBack

Namespace BFT00200Common

    ''' <summary>
    ''' Rows of the department and property pickers; GetCmbDeptCode aliases its columns to CCODE and
    ''' CNAME so they bind to these two properties.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>
    ''' A venue-maintenance request (CPROPERTY_ID, CREF_NO) of department CDEPT_CODE by user CUSER_ID: the venue is kept from
    ''' CSTART_DATE to CEND_DATE (yyyyMMdd); CSTATUS DRAFT or SUBMITTED. Also the row of the facility and venue lists.
    ''' </summary>
    Public Class BFT00200CommonDTO
        ''' <summary>
        ''' CDEPT_NAME, CFACILITY_NAME and CVENUE_NAME are not stored with the request;
        ''' SELECT_REQUEST fills them from its joins, and they stay Nothing when the joined row is
        ''' missing.
        ''' </summary>
        Public Property CPROPERTY_ID As String
        Public Property CREF_NO As String
        Public Property CDEPT_CODE As String
        Public Property CDEPT_NAME As String
        Public Property CFACILITY_CODE As String
        Public Property CFACILITY_NAME As String
        Public Property CVENUE_CODE As String
        Public Property CVENUE_NAME As String
        Public Property CSTART_DATE As String
        Public Property CEND_DATE As String
        Public Property CDESCRIPTION As String
        Public Property CUSER_ID As String
        Public Property CSTATUS As String
    End Class

End Namespace

Namespace BFT00200Back

    ''' <summary>
    ''' Inherits every request column, so R_GetRecord and R_Save map a request row straight onto
    ''' this type.
    ''' </summary>
    Public Class BFT00200DTO
        Inherits BFT00200Common.BFT00200CommonDTO
        Public Property CCOMPANY_ID As String
        Public Property CLANG_ID As String
        Public Property CTRANSACTION_CODE As String
    End Class

    Public Class BFT00200CLS

        ''' <summary>
        ''' Column names stay unqualified so the same text serves the single-table UPDATE and
        ''' DELETE; prefixing "M." in the joined query qualifies only CPROPERTY_ID, and CREF_NO is
        ''' left as written.
        ''' </summary>
        Private Const KEY As String = "CPROPERTY_ID = @CPROPERTY_ID AND CREF_NO = @CREF_NO"
        ''' <summary>
        ''' Every join is LEFT, so a request whose department, facility or venue row is gone still
        ''' comes back, just without that name. The department is reached through the property's
        ''' company, because DEPARTMENT is keyed by company and not by property. The trailing space
        ''' lets callers append "WHERE ..." directly.
        ''' </summary>
        Private Const SELECT_REQUEST As String =
            "SELECT M.CPROPERTY_ID, M.CREF_NO, M.CDEPT_CODE, D.CDEPT_NAME, M.CFACILITY_CODE, F.CFACILITY_NAME, M.CVENUE_CODE, V.CVENUE_NAME, " &
            "M.CSTART_DATE, M.CEND_DATE, M.CDESCRIPTION, M.CUSER_ID, M.CSTATUS FROM BF_VENUE_MAINTENANCE M " &
            "LEFT JOIN PROPERTY P ON P.CPROPERTY_ID = M.CPROPERTY_ID " &
            "LEFT JOIN DEPARTMENT D ON D.CCOMPANY_ID = P.CCOMPANY_ID AND D.CDEPT_CODE = M.CDEPT_CODE " &
            "LEFT JOIN BF_FACILITY F ON F.CPROPERTY_ID = M.CPROPERTY_ID AND F.CFACILITY_CODE = M.CFACILITY_CODE " &
            "LEFT JOIN BF_VENUE V ON V.CPROPERTY_ID = M.CPROPERTY_ID AND V.CFACILITY_CODE = M.CFACILITY_CODE AND V.CVENUE_CODE = M.CVENUE_CODE "

        Public Function R_GetRecord(poEntity As BFT00200DTO) As BFT00200DTO
            Return DbHelper.GetRecord(Of BFT00200DTO)(SELECT_REQUEST & "WHERE M." & KEY, poEntity)
        End Function

        ''' <summary>Adds a request as a draft, or edits one.</summary>
        Public Function R_Save(poEntity As BFT00200DTO, poCRUDMode As eCRUDMode) As BFT00200DTO
            ' The INSERT writes 'DRAFT' whatever CSTATUS the caller sends, and the UPDATE never
            ' sets CSTATUS, CUSER_ID or the key. A status therefore changes only through
            ' doSubmitProcess and doRedraftProcess. No status is checked here, so a submitted
            ' request can be edited too.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_REQUEST & "WHERE M." & KEY,
                "INSERT INTO BF_VENUE_MAINTENANCE (CPROPERTY_ID, CREF_NO, CDEPT_CODE, CFACILITY_CODE, CVENUE_CODE, CSTART_DATE, CEND_DATE, CDESCRIPTION, " &
                "CUSER_ID, CSTATUS) VALUES (@CPROPERTY_ID, @CREF_NO, @CDEPT_CODE, @CFACILITY_CODE, @CVENUE_CODE, @CSTART_DATE, @CEND_DATE, @CDESCRIPTION, " &
                "@CUSER_ID, 'DRAFT')",
                "UPDATE BF_VENUE_MAINTENANCE SET CDEPT_CODE = @CDEPT_CODE, CFACILITY_CODE = @CFACILITY_CODE, CVENUE_CODE = @CVENUE_CODE, " &
                "CSTART_DATE = @CSTART_DATE, CEND_DATE = @CEND_DATE, CDESCRIPTION = @CDESCRIPTION WHERE " & KEY)
        End Function

        ''' <summary>
        ''' Removes the request by key alone, in any status.
        ''' </summary>
        Public Sub R_Delete(poEntity As BFT00200DTO)
            DbHelper.Execute("DELETE FROM BF_VENUE_MAINTENANCE WHERE " & KEY, poEntity)
        End Sub

        Public Sub doSubmitProcess(poEntity As BFT00200DTO)
            ' Passes 'DRAFT' as the only status the change is allowed from, with the message to
            ' report for any other.
            ChangeStatus("BF_VENUE_MAINTENANCE", KEY, "CSTATUS = 'SUBMITTED'", "'DRAFT'", "Only a draft request can be submitted.", poEntity)
        End Sub

        Public Sub doRedraftProcess(poEntity As BFT00200DTO)
            ' The reverse of doSubmitProcess: only 'SUBMITTED' is accepted as the current status,
            ' so the two calls toggle a request between its two states.
            ChangeStatus("BF_VENUE_MAINTENANCE", KEY, "CSTATUS = 'DRAFT'", "'SUBMITTED'", "Only a submitted request can be redrafted.", poEntity)
        End Sub

        Public Function getDefaultRefNo(poEntity As BFT00200DTO) As String
            ' Numbers requests with the prefix "VM", apart from the "BK" booking numbers of
            ' BF_BOOKING.
            Return NextNumber("BF_VENUE_MAINTENANCE", "CREF_NO", "VM", poEntity)
        End Function

        ''' <summary>The departments of the property's company.</summary>
        Public Function GetCmbDeptCode(poEntity As BFT00200DTO) As List(Of BFT00200Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFT00200Common.ComboBoxDTO)(
                "SELECT D.CDEPT_CODE AS CCODE, D.CDEPT_NAME AS CNAME FROM DEPARTMENT D JOIN PROPERTY P ON P.CCOMPANY_ID = D.CCOMPANY_ID " &
                "WHERE P.CPROPERTY_ID = @CPROPERTY_ID ORDER BY D.CDEPT_CODE", poEntity)
        End Function

        Public Function GetCmbProperty(poEntity As BFT00200DTO) As List(Of BFT00200Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFT00200Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        Public Function getCmbFacilityList(poEntity As BFT00200DTO) As List(Of BFT00200Common.BFT00200CommonDTO)
            Return DbHelper.Query(Of BFT00200Common.BFT00200CommonDTO)(FACILITY_LIST, poEntity)
        End Function

        Public Function getCmbVenueList(poEntity As BFT00200DTO) As List(Of BFT00200Common.BFT00200CommonDTO)
            Return DbHelper.Query(Of BFT00200Common.BFT00200CommonDTO)(VENUE_LIST, poEntity)
        End Function

        ''' <summary>The user's requests for venues of the property.</summary>
        Public Function getMaintainVenueList(poEntity As BFT00200DTO) As List(Of BFT00200Common.BFT00200CommonDTO)
            ' Filtering on CUSER_ID limits the list to the caller's own requests, drafts and
            ' submitted ones alike.
            Return DbHelper.Query(Of BFT00200Common.BFT00200CommonDTO)(
                SELECT_REQUEST & "WHERE M.CPROPERTY_ID = @CPROPERTY_ID AND M.CUSER_ID = @CUSER_ID ORDER BY M.CREF_NO", poEntity)
        End Function

    End Class

End Namespace
