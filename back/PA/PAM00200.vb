Imports IXVEVIKBack
Imports PAM00100Back

Namespace PAM00200Common

    ''' <summary>
    ''' CCODE and CNAME pair for the property and vehicle-type pick-lists.
    ''' </summary>
    Public Class ComboboxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the quota list, of a quota's vehicle types, or of its (or the still available) unit types.</summary>
    Public Class PAM00200CommonDTO
        ''' <summary>
        ''' One shape serves four lists. getQuotaList fills the quota fields,
        ''' getQuotaVehicleTypeList fills the vehicle-type and NQUOTA fields, and the two unit-type
        ''' lists fill CUNIT_TYPE and its name.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CQUOTA_ID As String
        Public Property CQUOTA_NAME As String
        Public Property LACTIVE As Boolean
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        Public Property NQUOTA As Integer
        Public Property CUNIT_TYPE As String
        Public Property CUNIT_TYPE_NAME As String
    End Class

End Namespace

Namespace PAM00200Back

    ''' <summary>A parking quota of a property; CUNIT_TYPE names the unit type doAssignUnitType assigns to it.</summary>
    Public Class PAM00200DTO
        Public Property CCOMPANY_ID As String
        ''' <summary>
        ''' Not stored. Only the list queries that check USER_PROPERTY bind it.
        ''' </summary>
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CQUOTA_ID As String
        Public Property CQUOTA_NAME As String
        ''' <summary>
        ''' Written on insert only. R_Save's update leaves it alone, and doActiveInactiveQuota is
        ''' the call that changes it.
        ''' </summary>
        Public Property LACTIVE As Boolean
        ''' <summary>
        ''' Not a PA_QUOTA column; only doAssignUnitType binds it.
        ''' </summary>
        Public Property CUNIT_TYPE As String
    End Class

    ''' <summary>A quota line: how many vehicles of one type the quota allows.</summary>
    Public Class PAM00202DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CQUOTA_ID As String
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        ''' <summary>
        ''' How many vehicles of CVEHICLE_TYPE the quota allows; PAM00202CLS.R_Save updates it.
        ''' </summary>
        Public Property NQUOTA As Integer
    End Class

    Public Class PAM00200CLS

        ''' <summary>
        ''' Aliased X so getQuotaList can append USER_SEES; the trailing space lets a WHERE clause
        ''' follow.
        ''' </summary>
        Private Const SELECT_QUOTA As String = "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, X.CQUOTA_ID, X.CQUOTA_NAME, X.LACTIVE FROM PA_QUOTA X "
        ''' <summary>
        ''' This clause has no alias. It fits the single-table select and update on PA_QUOTA, and
        ''' also R_Delete's statements on PA_QUOTA_VEHICLE and PA_QUOTA_UNIT_TYPE, which carry the
        ''' same three key columns.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CQUOTA_ID = @CQUOTA_ID"
        ''' <summary>The active unit types T of the property that no quota has yet.</summary>
        Private Const AVAILABLE_UNIT_TYPE As String =
            "FROM PA_UNIT_TYPE T WHERE T.CPROPERTY_ID = @CPROPERTY_ID AND T.LACTIVE = 1 AND NOT EXISTS (SELECT 1 FROM PA_QUOTA_UNIT_TYPE A " &
            "WHERE A.CCOMPANY_ID = T.CCOMPANY_ID AND A.CPROPERTY_ID = T.CPROPERTY_ID AND A.CUNIT_TYPE = T.CUNIT_TYPE) "

        Public Function R_GetRecord(poEntity As PAM00200DTO) As PAM00200DTO
            Return DbHelper.GetRecord(Of PAM00200DTO)(SELECT_QUOTA & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' The update only renames the quota; LACTIVE and the key stay as they are.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00200DTO, poCRUDMode As eCRUDMode) As PAM00200DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_QUOTA & BY_KEY,
                "INSERT INTO PA_QUOTA (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CQUOTA_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CQUOTA_ID, @CQUOTA_NAME, @LACTIVE)",
                "UPDATE PA_QUOTA SET CQUOTA_NAME = @CQUOTA_NAME " & BY_KEY)
        End Function

        ''' <summary>Removes the quota with its vehicle-type lines and unit types.</summary>
        Public Sub R_Delete(poEntity As PAM00200DTO)
            ' The vehicle lines and unit types are deleted before the PA_QUOTA row, so the quota
            ' row is removed last.
            For Each lcTable In {"PA_QUOTA_VEHICLE", "PA_QUOTA_UNIT_TYPE", "PA_QUOTA"}
                DbHelper.Execute("DELETE FROM " & lcTable & " " & BY_KEY, poEntity)
            Next
        End Sub

        ''' <summary>Makes the quota active or inactive as LACTIVE says; refuses when it already is.</summary>
        Public Sub doActiveInactiveQuota(poParam As PAM00200DTO)
            ' The added LACTIVE <> @LACTIVE makes the update touch no row when the quota already
            ' has the asked state. For example, an active quota (LACTIVE 1) asked to become active
            ' yields 0 rows, and the method throws. A key with no quota also yields 0.
            If DbHelper.Execute("UPDATE PA_QUOTA SET LACTIVE = @LACTIVE " & BY_KEY & " AND LACTIVE <> @LACTIVE", poParam) = 0 Then
                R_GetRecord(poParam)
                ' The message follows the requested LACTIVE. When an existing quota causes the
                ' 0-row update, that value equals the quota's current state.
                Throw New Exception(If(poParam.LACTIVE, "Quota is already active.", "Quota is already inactive."))
            End If
        End Sub

        ''' <summary>Gives the quota the unit type CUNIT_TYPE, when the unit type is still available.</summary>
        Public Sub doAssignUnitType(poParam As PAM00200DTO)
            R_GetRecord(poParam)
            ' INSERT ... SELECT adds a row only when the SELECT finds the unit type. It must exist
            ' for this company and property, be active, and belong to no quota of the property,
            ' this one included. For example, a unit type already in quota Q1, asked for Q2, makes
            ' NOT EXISTS false, so 0 rows are inserted and the exception follows; assigning it to
            ' Q1 a second time fails the same way.
            If DbHelper.Execute("INSERT INTO PA_QUOTA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CUNIT_TYPE) " &
                                "SELECT T.CCOMPANY_ID, T.CPROPERTY_ID, @CQUOTA_ID, T.CUNIT_TYPE " & AVAILABLE_UNIT_TYPE &
                                "AND T.CCOMPANY_ID = @CCOMPANY_ID AND T.CUNIT_TYPE = @CUNIT_TYPE", poParam) = 0 Then
                Throw New Exception("Unit type is not available.")
            End If
        End Sub

        Public Function GetCmbProperty(poParam As PAM00200DTO) As List(Of PAM00200Common.ComboboxDTO)
            Return DbHelper.Query(Of PAM00200Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        ''' <summary>
        ''' Reuses PAM00100CLS.VEHICLE_TYPE_LIST, binding CUSER_ID and CPROPERTY_ID from the
        ''' PAM00200DTO.
        ''' </summary>
        Public Function getCmbVehicleType(poParam As PAM00200DTO) As List(Of PAM00200Common.ComboboxDTO)
            Return DbHelper.Query(Of PAM00200Common.ComboboxDTO)(PAM00100CLS.VEHICLE_TYPE_LIST, poParam)
        End Function

        ''' <summary>
        ''' Lists active and inactive quotas of CPROPERTY_ID alike; the list is empty when CUSER_ID
        ''' has no USER_PROPERTY row for that property.
        ''' </summary>
        Public Function getQuotaList(poParam As PAM00200DTO) As List(Of PAM00200Common.PAM00200CommonDTO)
            Return DbHelper.Query(Of PAM00200Common.PAM00200CommonDTO)(SELECT_QUOTA & PAM00100CLS.USER_SEES & "ORDER BY X.CQUOTA_ID", poParam)
        End Function

        ''' <summary>
        ''' SELECT_LINE aliases PA_QUOTA_VEHICLE as X, so USER_SEES applies to the lines and the
        ''' quota condition follows with AND.
        ''' </summary>
        Public Function getQuotaVehicleTypeList(poParam As PAM00200DTO) As List(Of PAM00200Common.PAM00200CommonDTO)
            Return DbHelper.Query(Of PAM00200Common.PAM00200CommonDTO)(
                PAM00202CLS.SELECT_LINE & PAM00100CLS.USER_SEES & "AND X.CQUOTA_ID = @CQUOTA_ID ORDER BY X.CVEHICLE_TYPE", poParam)
        End Function

        ''' <summary>
        ''' The LEFT JOIN keeps a unit type of the quota whose PA_UNIT_TYPE row is missing, with a
        ''' null name; inactive unit types still show here.
        ''' </summary>
        Public Function getQuotaUnitTypeList(poParam As PAM00200DTO) As List(Of PAM00200Common.PAM00200CommonDTO)
            Return DbHelper.Query(Of PAM00200Common.PAM00200CommonDTO)(
                "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, X.CQUOTA_ID, X.CUNIT_TYPE, T.CUNIT_TYPE_NAME FROM PA_QUOTA_UNIT_TYPE X " &
                "LEFT JOIN PA_UNIT_TYPE T ON T.CCOMPANY_ID = X.CCOMPANY_ID AND T.CPROPERTY_ID = X.CPROPERTY_ID AND T.CUNIT_TYPE = X.CUNIT_TYPE " &
                PAM00100CLS.USER_SEES & "AND X.CQUOTA_ID = @CQUOTA_ID ORDER BY X.CUNIT_TYPE", poParam)
        End Function

        ''' <summary>
        ''' Applies the same availability test as doAssignUnitType through AVAILABLE_UNIT_TYPE.
        ''' Because the alias here is T, not X, an EXISTS on USER_PROPERTY takes the place of
        ''' USER_SEES.
        ''' </summary>
        Public Function getAvailableUnitTypeList(poParam As PAM00200DTO) As List(Of PAM00200Common.PAM00200CommonDTO)
            Return DbHelper.Query(Of PAM00200Common.PAM00200CommonDTO)(
                "SELECT T.CCOMPANY_ID, T.CPROPERTY_ID, T.CUNIT_TYPE, T.CUNIT_TYPE_NAME " & AVAILABLE_UNIT_TYPE &
                "AND EXISTS (SELECT 1 FROM USER_PROPERTY U WHERE U.CCOMPANY_ID = T.CCOMPANY_ID AND U.CPROPERTY_ID = T.CPROPERTY_ID " &
                "AND U.CUSER_ID = @CUSER_ID) ORDER BY T.CUNIT_TYPE", poParam)
        End Function

    End Class

    ''' <summary>
    ''' Reads, saves and deletes single vehicle-type lines of a quota.
    ''' </summary>
    Public Class PAM00202CLS

        ''' <summary>
        ''' Friend so that PAM00200CLS can list lines with it; it uses the alias X like the other
        ''' list queries.
        ''' </summary>
        Friend Const SELECT_LINE As String =
            "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, X.CQUOTA_ID, X.CVEHICLE_TYPE, V.CVEHICLE_TYPE_NAME, X.NQUOTA FROM PA_QUOTA_VEHICLE X " &
            "LEFT JOIN PA_VEHICLE_TYPE V ON V.CCOMPANY_ID = X.CCOMPANY_ID AND V.CPROPERTY_ID = X.CPROPERTY_ID AND V.CVEHICLE_TYPE = X.CVEHICLE_TYPE "
        ''' <summary>
        ''' The columns are qualified with X, so the update and delete must name the table AS X for
        ''' them to resolve.
        ''' </summary>
        Private Const BY_KEY As String =
            "WHERE X.CCOMPANY_ID = @CCOMPANY_ID AND X.CPROPERTY_ID = @CPROPERTY_ID AND X.CQUOTA_ID = @CQUOTA_ID AND X.CVEHICLE_TYPE = @CVEHICLE_TYPE"

        Public Function R_GetRecord(poEntity As PAM00202DTO) As PAM00202DTO
            Return DbHelper.GetRecord(Of PAM00202DTO)(SELECT_LINE & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' Only NQUOTA can be updated; the vehicle type of a line is part of its key.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00202DTO, poCRUDMode As eCRUDMode) As PAM00202DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_LINE & BY_KEY,
                "INSERT INTO PA_QUOTA_VEHICLE (CCOMPANY_ID, CPROPERTY_ID, CQUOTA_ID, CVEHICLE_TYPE, NQUOTA) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CQUOTA_ID, @CVEHICLE_TYPE, @NQUOTA)",
                "UPDATE PA_QUOTA_VEHICLE AS X SET NQUOTA = @NQUOTA " & BY_KEY)
        End Function

        ''' <summary>
        ''' Removes one line; the quota and its other lines stay.
        ''' </summary>
        Public Sub R_Delete(poEntity As PAM00202DTO)
            DbHelper.Execute("DELETE FROM PA_QUOTA_VEHICLE AS X " & BY_KEY, poEntity)
        End Sub

    End Class

End Namespace
