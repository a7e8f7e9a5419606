Imports IXVEVIKBack
Imports BLT00100Common

Namespace BLT00100Common

    ''' <summary>
    ''' Code/name rows of the building, floor, tenant and code-set pickers.
    ''' </summary>
    Public Class ComboboxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>One row type for the property, unit, permit and permit-member lists.</summary>
    Public Class BLT00100CommonDTO
        ''' <summary>
        ''' One wide row for several lists: each query fills only its own columns and leaves the
        ''' others Nothing or 0.
        ''' </summary>
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CREF_NO As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CUNIT_NAME As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CTRANS_TYPE As String
        Public Property CTRANS_STATUS As String
        ''' <summary>
        ''' A member's position within its permit, renumbered from 1 by R_Save and used to order
        ''' getGridLivingPermitMemberList.
        ''' </summary>
        Public Property ISEQ As Integer
        Public Property CMEMBER_NAME As String
        Public Property CGENDER As String
        Public Property CID_TYPE As String
        Public Property CID_NO As String
        Public Property CNATIONALITY As String
        Public Property CRELATION As String
        Public Property CBIRTH_DATE As String
    End Class

End Namespace

Namespace BLT00100Back

    ''' <summary>A living permit (keys CPROPERTY_ID, CREF_NO) with its members, and the filters of the lists.</summary>
    Public Class BLT00100DTO
        Public Property CCCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CREF_NO As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CTRANS_TYPE As String
        Public Property CTRANS_STATUS As String
        ''' <summary>
        ''' When a flag is True, getGridLivingPermitList skips the matching filter and the value
        ''' beside it is ignored.
        ''' </summary>
        Public Property LALL_BUILDING As Boolean
        Public Property LALL_FLOOR As Boolean
        Public Property LALL_UNIT As Boolean
        Public Property LALL_TENANT As Boolean
        Public Property LALL_TRANS_TYPE As Boolean
        Public Property LALL_TRANS_STATUS As Boolean
        ''' <summary>
        ''' Filled by R_GetRecord. R_Save replaces the stored members with this list, and Nothing
        ''' counts as an empty list.
        ''' </summary>
        Public Property MEMBERS As List(Of BLT00100CommonDTO)
    End Class

    Public Class BLT00100CLS

        ''' <summary>Permit statuses (CODE_LIST class BLT_TRANS_STATUS).</summary>
        Public Const STATUS_OPEN As String = "10", STATUS_CONFIRMED As String = "20", STATUS_MOVED_OUT As String = "30"

        ''' <summary>
        ''' Ends inside a WHERE on the property, so anything appended must begin with AND. The LEFT
        ''' JOIN keeps a permit whose tenant row is missing, with CTENANT_NAME left Nothing.
        ''' </summary>
        Private Const SELECT_PERMIT As String =
            "SELECT P.CPROPERTY_ID, P.CREF_NO, P.CBUILDING_ID, P.CFLOOR_ID, P.CUNIT_ID, P.CTENANT_ID, T.CTENANT_NAME, P.CTRANS_TYPE, P.CTRANS_STATUS " &
            "FROM LIVING_PERMIT P LEFT JOIN TENANT T ON T.CPROPERTY_ID = P.CPROPERTY_ID AND T.CTENANT_ID = P.CTENANT_ID WHERE P.CPROPERTY_ID = @CPROPERTY_ID "
        Private Const BY_KEY As String = "AND P.CREF_NO = @CREF_NO"

        Public Function R_GetRecord(poEntity As BLT00100DTO) As BLT00100DTO
            ' Members are fetched with the stored record, not the request, so the unit and tenant
            ' conditions of getGridLivingPermitMemberList match the permit's own values.
            Dim loResult = DbHelper.GetRecord(Of BLT00100DTO)(SELECT_PERMIT & BY_KEY, poEntity)
            loResult.MEMBERS = getGridLivingPermitMemberList(loResult)
            Return loResult
        End Function

        ''' <summary>Saves the permit (a new one is open) and replaces its members by those of poEntity.</summary>
        Public Function R_Save(poEntity As BLT00100DTO, poCRUDMode As eCRUDMode) As BLT00100DTO
            ' A new permit always starts open. The UPDATE below never sets CTRANS_STATUS, so an
            ' edit cannot change it.
            If poCRUDMode = eCRUDMode.AddMode Then poEntity.CTRANS_STATUS = STATUS_OPEN
            ' The re-read result is discarded; the return value comes from R_GetRecord after the
            ' members are written.
            DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_PERMIT & BY_KEY,
                "INSERT INTO LIVING_PERMIT (CPROPERTY_ID, CREF_NO, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CTENANT_ID, CTRANS_TYPE, CTRANS_STATUS) " &
                "VALUES (@CPROPERTY_ID, @CREF_NO, @CBUILDING_ID, @CFLOOR_ID, @CUNIT_ID, @CTENANT_ID, @CTRANS_TYPE, @CTRANS_STATUS)",
                "UPDATE LIVING_PERMIT SET CBUILDING_ID = @CBUILDING_ID, CFLOOR_ID = @CFLOOR_ID, CUNIT_ID = @CUNIT_ID, CTENANT_ID = @CTENANT_ID, " &
                "CTRANS_TYPE = @CTRANS_TYPE WHERE CPROPERTY_ID = @CPROPERTY_ID AND CREF_NO = @CREF_NO")
            ' Members are replaced wholesale rather than matched. Deleting all of them first lets
            ' the loop renumber ISEQ from 1 in list order: with three members, removing the second
            ' makes the third ISEQ 2.
            DbHelper.Execute("DELETE FROM LIVING_PERMIT_MEMBER WHERE CPROPERTY_ID = @CPROPERTY_ID AND CREF_NO = @CREF_NO", poEntity)
            Dim lnSeq = 0
            ' A Nothing member list is treated as empty, which leaves the permit with no members.
            For Each loMember In If(poEntity.MEMBERS, New List(Of BLT00100CommonDTO))
                lnSeq += 1
                ' Overwrites the keys on each member, so every row belongs to this permit whatever
                ' the caller put there; the caller's member objects are changed.
                loMember.CPROPERTY_ID = poEntity.CPROPERTY_ID
                loMember.CREF_NO = poEntity.CREF_NO
                loMember.ISEQ = lnSeq
                DbHelper.Execute("INSERT INTO LIVING_PERMIT_MEMBER (CPROPERTY_ID, CREF_NO, ISEQ, CMEMBER_NAME, CGENDER, CID_TYPE, CID_NO, CNATIONALITY, " &
                    "CRELATION, CBIRTH_DATE) VALUES (@CPROPERTY_ID, @CREF_NO, @ISEQ, @CMEMBER_NAME, @CGENDER, @CID_TYPE, @CID_NO, @CNATIONALITY, " &
                    "@CRELATION, @CBIRTH_DATE)", loMember)
            Next
            ' Returns what is now stored, including the tenant name and the renumbered members.
            Return R_GetRecord(poEntity)
        End Function

        Public Sub doConfirmProcess(poParam As BLT00100DTO)
            ' Open (10) to confirmed (20); any other current status is refused.
            ChangeStatus(poParam, STATUS_OPEN, STATUS_CONFIRMED, "Only an open permit can be confirmed.")
        End Sub

        Public Sub doMoveOutPermit(poParam As BLT00100DTO)
            ' Confirmed (20) to moved out (30).
            ChangeStatus(poParam, STATUS_CONFIRMED, STATUS_MOVED_OUT, "Only a confirmed permit can be moved out.")
        End Sub

        Private Sub ChangeStatus(poParam As BLT00100DTO, pcFrom As String, pcTo As String, pcRefusal As String)
            If DbHelper.Execute("UPDATE LIVING_PERMIT SET CTRANS_STATUS = @CTO WHERE CPROPERTY_ID = @CPROPERTY_ID AND CREF_NO = @CREF_NO " &
                                "AND CTRANS_STATUS = @CFROM", New With {poParam.CPROPERTY_ID, poParam.CREF_NO, .CFROM = pcFrom, .CTO = pcTo}) = 0 Then
                Throw New Exception(pcRefusal)
            End If
        End Sub

        ''' <summary>The permits of the property; each filter applies unless its LALL_ flag is set.</summary>
        Public Function getGridLivingPermitList(poParam As BLT00100DTO) As List(Of BLT00100CommonDTO)
            ' Each condition reads "flag OR match". With LALL_BUILDING True and the others False,
            ' for example, permits of any building are returned, but only those of the given
            ' floor, unit, tenant, type and status.
            Return DbHelper.Query(Of BLT00100CommonDTO)(SELECT_PERMIT &
                "AND (@LALL_BUILDING OR P.CBUILDING_ID = @CBUILDING_ID) AND (@LALL_FLOOR OR P.CFLOOR_ID = @CFLOOR_ID) " &
                "AND (@LALL_UNIT OR P.CUNIT_ID = @CUNIT_ID) AND (@LALL_TENANT OR P.CTENANT_ID = @CTENANT_ID) " &
                "AND (@LALL_TRANS_TYPE OR P.CTRANS_TYPE = @CTRANS_TYPE) AND (@LALL_TRANS_STATUS OR P.CTRANS_STATUS = @CTRANS_STATUS) ORDER BY P.CREF_NO", poParam)
        End Function

        ''' <summary>
        ''' Besides the key, the permit must have the given unit and tenant, so a caller passing
        ''' other values gets an empty list. A permit whose CUNIT_ID or CTENANT_ID is null also
        ''' yields none, since equality with null never holds.
        ''' </summary>
        Public Function getGridLivingPermitMemberList(poParam As BLT00100DTO) As List(Of BLT00100CommonDTO)
            Return DbHelper.Query(Of BLT00100CommonDTO)(
                "SELECT M.* FROM LIVING_PERMIT_MEMBER M JOIN LIVING_PERMIT P ON P.CPROPERTY_ID = M.CPROPERTY_ID AND P.CREF_NO = M.CREF_NO " &
                "WHERE M.CPROPERTY_ID = @CPROPERTY_ID AND M.CREF_NO = @CREF_NO AND P.CUNIT_ID = @CUNIT_ID AND P.CTENANT_ID = @CTENANT_ID ORDER BY M.ISEQ", poParam)
        End Function

        ''' <summary>The company's properties the user sees.</summary>
        Public Function getCmbProperty(poParam As BLT00100DTO) As List(Of BLT00100CommonDTO)
            ' Inner join with USER_PROPERTY: only properties the user is linked to, within the
            ' company.
            Return DbHelper.Query(Of BLT00100CommonDTO)("SELECT P.CPROPERTY_ID, P.CPROPERTY_NAME FROM PROPERTY P JOIN USER_PROPERTY U " &
                "ON U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID WHERE P.CCOMPANY_ID = @CCCOMPANY_ID AND U.CUSER_ID = @CUSER_ID " &
                "ORDER BY P.CPROPERTY_ID", poParam)
        End Function

        ''' <summary>The buildings of the property (BLR00100 lists them too).</summary>
        Friend Const SELECT_BUILDING As String =
            "SELECT CBUILDING_ID AS CCODE, CBUILDING_NAME AS CNAME FROM BUILDING WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CBUILDING_ID"

        ''' <summary>
        ''' Same query as BLR00100's building picker.
        ''' </summary>
        Public Function getCmbBuilding(poParam As BLT00100DTO) As List(Of ComboboxDTO)
            Return DbHelper.Query(Of ComboboxDTO)(SELECT_BUILDING, poParam)
        End Function

        Public Function getCmbFloor(poParam As BLT00100DTO) As List(Of ComboboxDTO)
            ' Needs both property and building; the floors of one building only.
            Return DbHelper.Query(Of ComboboxDTO)("SELECT CFLOOR_ID AS CCODE, CFLOOR_NAME AS CNAME FROM FLOOR " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CBUILDING_ID = @CBUILDING_ID ORDER BY CFLOOR_ID", poParam)
        End Function

        Public Function getCmbUnit(poParam As BLT00100DTO) As List(Of BLT00100CommonDTO)
            ' Needs property, building and floor.
            Return DbHelper.Query(Of BLT00100CommonDTO)("SELECT CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME FROM UNIT " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CBUILDING_ID = @CBUILDING_ID AND CFLOOR_ID = @CFLOOR_ID ORDER BY CUNIT_ID", poParam)
        End Function

        ''' <summary>The units of the floor that a tenant occupies, with the tenant.</summary>
        Public Function getLookupUnit(poParam As BLT00100DTO) As List(Of BLT00100CommonDTO)
            ' The inner join drops units that have no tenant row and repeats a unit once for each
            ' matching tenant.
            Return DbHelper.Query(Of BLT00100CommonDTO)("SELECT U.CBUILDING_ID, U.CFLOOR_ID, U.CUNIT_ID, U.CUNIT_NAME, T.CTENANT_ID, T.CTENANT_NAME " &
                "FROM UNIT U JOIN TENANT T ON T.CCOMPANY_ID = U.CCOMPANY_ID AND T.CPROPERTY_ID = U.CPROPERTY_ID AND T.CBUILDING_ID = U.CBUILDING_ID " &
                "AND T.CFLOOR_ID = U.CFLOOR_ID AND T.CUNIT_ID = U.CUNIT_ID " &
                "WHERE U.CPROPERTY_ID = @CPROPERTY_ID AND U.CBUILDING_ID = @CBUILDING_ID AND U.CFLOOR_ID = @CFLOOR_ID ORDER BY U.CUNIT_ID", poParam)
        End Function

        Public Function getCmbTenant(poParam As BLT00100DTO) As List(Of ComboboxDTO)
            ' Narrowed down to a single unit, so this lists the tenants of that unit.
            Return DbHelper.Query(Of ComboboxDTO)("SELECT CTENANT_ID AS CCODE, CTENANT_NAME AS CNAME FROM TENANT WHERE CPROPERTY_ID = @CPROPERTY_ID " &
                "AND CBUILDING_ID = @CBUILDING_ID AND CFLOOR_ID = @CFLOOR_ID AND CUNIT_ID = @CUNIT_ID ORDER BY CTENANT_ID", poParam)
        End Function

        Public Function getCmbGender(pcPropertyID As String) As List(Of ComboboxDTO)
            ' The property argument does not select the set; only the class name does.
            Return CodeList(Of ComboboxDTO)("GENDER")
        End Function

        Public Function getCmbIDType(pcPropertyID As String) As List(Of ComboboxDTO)
            Return CodeList(Of ComboboxDTO)("ID_TYPE")
        End Function

        Public Function getCmbNationality(pcPropertyID As String) As List(Of ComboboxDTO)
            Return CodeList(Of ComboboxDTO)("NATIONALITY")
        End Function

        Public Function getCmbRelation(pcPropertyID As String) As List(Of ComboboxDTO)
            Return CodeList(Of ComboboxDTO)("RELATION")
        End Function

        Public Function getCmbTransStatus() As List(Of ComboboxDTO)
            ' The codes of this set are the STATUS_ constants above.
            Return CodeList(Of ComboboxDTO)("BLT_TRANS_STATUS")
        End Function

        Public Function getCmbTransType() As List(Of ComboboxDTO)
            Return CodeList(Of ComboboxDTO)("BLT_TRANS_TYPE")
        End Function

        ''' <summary>A code set of CODE_LIST (BLR00100 lists some too); these lists are asked for without a language, so in English.</summary>
        Friend Shared Function CodeList(Of T As New)(pcClass As String) As List(Of T)
            ' Every code set of this class is read in English ("EN").
            Return DbHelper.CodeList(Of T)(pcClass, "EN")
        End Function

    End Class

End Namespace
