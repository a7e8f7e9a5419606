Imports IXVEVIKBack
Imports PAM00100Back

Namespace PAT00100Common

    ''' <summary>
    ''' Same shape as PAM00100Common.ComboboxDTO; the property, vehicle-type and period pick-lists
    ''' use it.
    ''' </summary>
    Public Class ComboboxDTO
        Inherits PAM00100Common.ComboboxDTO
    End Class

    ''' <summary>A row of the parking list (a registered vehicle), or of the unit or tenant pick-list.</summary>
    Public Class PAT00100CommonDTO
        ''' <summary>
        ''' The properties match the columns of PARKING_ROWS; getCmbTenant and getCmbUnit select
        ''' only a few of them, leaving the rest unset.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPARKING_ID As String
        Public Property CBUILDING_ID As String
        Public Property CUNIT_ID As String
        Public Property CUNIT_NAME As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        Public Property CPOLICE_NO As String
        Public Property CRFID As String
        Public Property CPERIOD As String
        ''' <summary>
        ''' R_Save sets this from getFreeParking; a free registration carries fee 0.
        ''' </summary>
        Public Property LFREE As Boolean
        Public Property NPARKING_FEE As Decimal
    End Class

End Namespace

Namespace PAT00100Back

    ''' <summary>A tenant's vehicle registered for parking in the month CPERIOD (yyyyMM).</summary>
    Public Class PAT00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPARKING_ID As String
        Public Property CUNIT_ID As String
        Public Property CTENANT_ID As String
        Public Property CVEHICLE_TYPE As String
        Public Property CPOLICE_NO As String
        Public Property CRFID As String
        Public Property CPERIOD As String
        Public Property LFREE As Boolean
        Public Property NPARKING_FEE As Decimal
        ''' <summary>
        ''' NNO_OF_VEHICLE and NTOTAL_PARKING_FEE are not PA_PARKING columns. SELECT_RECORD, the
        ''' INSERT and the UPDATE omit them, and only getNoofVehicle and getTotalParkingFee fill
        ''' them.
        ''' </summary>
        Public Property NNO_OF_VEHICLE As Integer
        Public Property NTOTAL_PARKING_FEE As Decimal
    End Class

    ''' <summary>
    ''' Handles parking registrations: reads, saves with a computed fee, deletes, and changes RFID
    ''' and police number under a uniqueness test. It also gives the lists and totals, and the
    ''' PARKING_ROWS base query shared with PAR00200CLS and PAR00300CLS.
    ''' </summary>
    Public Class PAT00100CLS

        ''' <summary>Registered vehicles X with their building, unit, tenant and vehicle-type names; a WHERE follows.</summary>
        Friend Const PARKING_ROWS As String =
            "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, X.CPARKING_ID, N.CBUILDING_ID, X.CUNIT_ID, N.CUNIT_NAME, X.CTENANT_ID, T.CTENANT_NAME, " &
            "X.CVEHICLE_TYPE, V.CVEHICLE_TYPE_NAME, X.CPOLICE_NO, X.CRFID, X.CPERIOD, X.LFREE, X.NPARKING_FEE FROM PA_PARKING X " &
            "LEFT JOIN UNIT N ON N.CCOMPANY_ID = X.CCOMPANY_ID AND N.CPROPERTY_ID = X.CPROPERTY_ID AND N.CUNIT_ID = X.CUNIT_ID " &
            "LEFT JOIN TENANT T ON T.CCOMPANY_ID = X.CCOMPANY_ID AND T.CPROPERTY_ID = X.CPROPERTY_ID AND T.CTENANT_ID = X.CTENANT_ID " &
            "LEFT JOIN PA_VEHICLE_TYPE V ON V.CCOMPANY_ID = X.CCOMPANY_ID AND V.CPROPERTY_ID = X.CPROPERTY_ID AND V.CVEHICLE_TYPE = X.CVEHICLE_TYPE "
        ''' <summary>
        ''' Selects plain PA_PARKING columns under alias X, so the X. prefix in BY_KEY fits. It has
        ''' no joins, so the name fields stay empty. R_GetRecord and the reload in R_Save both use
        ''' it.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CPARKING_ID, CUNIT_ID, CTENANT_ID, CVEHICLE_TYPE, CPOLICE_NO, CRFID, CPERIOD, LFREE, NPARKING_FEE FROM PA_PARKING X "
        ''' <summary>
        ''' The key of a registration is company, property and parking id. The get, save, delete and
        ''' SetUnique statements all append it.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE X.CCOMPANY_ID = @CCOMPANY_ID AND X.CPROPERTY_ID = @CPROPERTY_ID AND X.CPARKING_ID = @CPARKING_ID"
        ''' <summary>The registrations of the unit's vehicles of one type in the period.</summary>
        Private Const UNIT_VEHICLES As String =
            "FROM PA_PARKING WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CUNIT_ID = @CUNIT_ID " &
            "AND CVEHICLE_TYPE = @CVEHICLE_TYPE AND CPERIOD = @CPERIOD "

        Public Function R_GetRecord(poEntity As PAT00100DTO) As PAT00100DTO
            Return DbHelper.GetRecord(Of PAT00100DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>Stores the registration with its fee: nothing while the unit's quota is not used up, else the vehicle type's price.</summary>
        Public Function R_Save(poEntity As PAT00100DTO, poCRUDMode As eCRUDMode) As PAT00100DTO
            ' NPRICE is aliased to NPARKING_FEE so it lands in that DTO property; if several price
            ' rows match, the first is used.
            Dim loPrice = DbHelper.Query(Of PAT00100DTO)("SELECT NPRICE AS NPARKING_FEE FROM PA_PARKING_PRICE " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE", poEntity)
            ' This is checked before anything is written, so a type without a price cannot be
            ' registered, even when the registration would be free.
            If loPrice.Count = 0 Then Throw New Exception("The vehicle type has no parking price.")
            ' The free status is decided before saving. getFreeParking leaves this CPARKING_ID out
            ' of its count, so an edited registration does not compete with itself for the quota.
            poEntity.LFREE = getFreeParking(poEntity)
            poEntity.NPARKING_FEE = If(poEntity.LFREE, 0, loPrice(0).NPARKING_FEE)
            ' The CRUD mode picks the INSERT or the UPDATE, and SELECT_RECORD & BY_KEY serves for
            ' the reload. The UPDATE leaves CPOLICE_NO and CRFID alone; those change only through
            ' doUpdateRFID and doReplacementPoliceNo. The fee is recomputed on each save, so
            ' changing the type or period can turn a free registration into a paid one or the
            ' reverse.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO PA_PARKING (CCOMPANY_ID, CPROPERTY_ID, CPARKING_ID, CUNIT_ID, CTENANT_ID, CVEHICLE_TYPE, CPOLICE_NO, CRFID, CPERIOD, LFREE, NPARKING_FEE) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CPARKING_ID, @CUNIT_ID, @CTENANT_ID, @CVEHICLE_TYPE, @CPOLICE_NO, @CRFID, @CPERIOD, @LFREE, @NPARKING_FEE)",
                "UPDATE PA_PARKING AS X SET CUNIT_ID = @CUNIT_ID, CTENANT_ID = @CTENANT_ID, CVEHICLE_TYPE = @CVEHICLE_TYPE, CPERIOD = @CPERIOD, " &
                "LFREE = @LFREE, NPARKING_FEE = @NPARKING_FEE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As PAT00100DTO)
            ' Removes the registration matched by BY_KEY; when no row has that key, nothing is
            ' deleted.
            DbHelper.Execute("DELETE FROM PA_PARKING AS X " & BY_KEY, poEntity)
        End Sub

        ''' <summary>Sets the column of the registration, unless another vehicle of the property holds the value in the same period.</summary>
        Private Sub SetUnique(poParam As PAT00100DTO, pcColumn As String, pcInUse As String)
            ' The NOT EXISTS makes the check and the write one statement: the column is set only
            ' when no other registration of the same company, property and period holds the new
            ' value. pcColumn goes into the SQL text and names the parameter, so it must be both a
            ' PA_PARKING column and a DTO property; both callers pass constants. Zero rows updated
            ' means either the value is taken or no row has the key.
            If DbHelper.Execute("UPDATE PA_PARKING AS X SET " & pcColumn & " = @" & pcColumn & " " & BY_KEY & " AND NOT EXISTS (SELECT 1 FROM PA_PARKING O " &
                                "WHERE O.CCOMPANY_ID = X.CCOMPANY_ID AND O.CPROPERTY_ID = X.CPROPERTY_ID AND O.CPERIOD = X.CPERIOD " &
                                "AND O.CPARKING_ID <> X.CPARKING_ID AND O." & pcColumn & " = @" & pcColumn & ")", poParam) = 0 Then
                R_GetRecord(poParam)
                ' Raised for either cause of zero rows, with the caller's message.
                Throw New Exception(pcInUse)
            End If
        End Sub

        Public Sub doUpdateRFID(poParam As PAT00100DTO)
            ' A card may repeat across periods, since SetUnique compares within CPERIOD only.
            SetUnique(poParam, "CRFID", "The RFID card is in use by another vehicle.")
        End Sub

        Public Sub doReplacementPoliceNo(poParam As PAT00100DTO)
            ' The same rule applies to the police number: it is unique per company, property and
            ' period.
            SetUnique(poParam, "CPOLICE_NO", "The police number is registered for another vehicle.")
        End Sub

        ''' <summary>The parking terms of the property pcPropertyId.</summary>
        Public Function getTermConditionParking(pcPropertyId As String) As String
            ' Keyed on the property alone; the anonymous object supplies @CPROPERTY_ID, and the
            ' PAM00100DTO result carries CTERM_CONDITION.
            Return DbHelper.GetRecord(Of PAM00100DTO)("SELECT CTERM_CONDITION FROM PA_SETUP WHERE CPROPERTY_ID = @CPROPERTY_ID",
                                                      New With {.CPROPERTY_ID = pcPropertyId}).CTERM_CONDITION
        End Function

        ''' <summary>The fees of the tenant's vehicles in the period, in NTOTAL_PARKING_FEE.</summary>
        Public Function getTotalParkingFee(poParam As PAT00100DTO) As PAT00100DTO
            ' An aggregate without GROUP BY returns one row, so index 0 exists, and IFNULL turns a
            ' tenant with no registrations into 0. The sum spans all the tenant's units and
            ' vehicle types, and free registrations add 0.
            poParam.NTOTAL_PARKING_FEE = DbHelper.Query(Of PAT00100DTO)("SELECT IFNULL(SUM(NPARKING_FEE), 0) AS NTOTAL_PARKING_FEE FROM PA_PARKING " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID AND CPERIOD = @CPERIOD", poParam)(0).NTOTAL_PARKING_FEE
            Return poParam
        End Function

        ''' <summary>
        ''' True while the active quota of the unit's type allows more free vehicles of the type in the period than the unit
        ''' has (besides this registration).
        ''' </summary>
        Public Function getFreeParking(poParam As PAT00100DTO) As Boolean
            ' The left side sums the NQUOTA of the vehicle type over each active quota linked to
            ' the unit's type. The right side counts the unit's free registrations of that type in
            ' the period, less this one; IFNULL lets a new registration with no id count them all.
            ' Example: a quota of 2 with two free cars already gives 2 > 2, which is False, so the
            ' new car pays. A unit with no active quota sums to 0 and is never free.
            Return DbHelper.Query(Of PAT00100DTO)(
                "SELECT (SELECT IFNULL(SUM(L.NQUOTA), 0) FROM UNIT N JOIN PA_QUOTA_UNIT_TYPE A ON A.CCOMPANY_ID = N.CCOMPANY_ID " &
                "AND A.CPROPERTY_ID = N.CPROPERTY_ID AND A.CUNIT_TYPE = N.CUNIT_TYPE JOIN PA_QUOTA Q ON Q.CCOMPANY_ID = A.CCOMPANY_ID " &
                "AND Q.CPROPERTY_ID = A.CPROPERTY_ID AND Q.CQUOTA_ID = A.CQUOTA_ID AND Q.LACTIVE = 1 JOIN PA_QUOTA_VEHICLE L " &
                "ON L.CCOMPANY_ID = Q.CCOMPANY_ID AND L.CPROPERTY_ID = Q.CPROPERTY_ID AND L.CQUOTA_ID = Q.CQUOTA_ID AND L.CVEHICLE_TYPE = @CVEHICLE_TYPE " &
                "WHERE N.CCOMPANY_ID = @CCOMPANY_ID AND N.CPROPERTY_ID = @CPROPERTY_ID AND N.CUNIT_ID = @CUNIT_ID) > " &
                "(SELECT COUNT(*) " & UNIT_VEHICLES & "AND LFREE = 1 AND CPARKING_ID <> IFNULL(@CPARKING_ID, '')) AS LFREE", poParam)(0).LFREE
        End Function

        ''' <summary>The number of the unit's vehicles of the type registered in the period, in NNO_OF_VEHICLE.</summary>
        Public Function getNoofVehicle(poParam As PAT00100DTO) As PAT00100DTO
            ' Counts free and paid registrations alike, including this one once it is stored.
            poParam.NNO_OF_VEHICLE = DbHelper.Query(Of PAT00100DTO)("SELECT COUNT(*) AS NNO_OF_VEHICLE " & UNIT_VEHICLES, poParam)(0).NNO_OF_VEHICLE
            Return poParam
        End Function

        Public Function GetCmbProperty(poParam As PAT00100DTO) As List(Of PAT00100Common.ComboboxDTO)
            Return DbHelper.Query(Of PAT00100Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        ''' <summary>The property's vehicles, of the unit CUNIT_ID and the type CVEHICLE_TYPE when they are given.</summary>
        Public Function getParkingList(poParam As PAT00100DTO) As List(Of PAT00100Common.PAT00100CommonDTO)
            ' IFNULL(@p, '') IN ('', column) lets a null or empty value match every row and any
            ' other value match exactly. For example, CUNIT_ID empty and CVEHICLE_TYPE 'CAR' list
            ' the CAR registrations of all units, over all periods.
            Return DbHelper.Query(Of PAT00100Common.PAT00100CommonDTO)(PARKING_ROWS & PAM00100CLS.USER_SEES &
                "AND IFNULL(@CUNIT_ID, '') IN ('', X.CUNIT_ID) AND IFNULL(@CVEHICLE_TYPE, '') IN ('', X.CVEHICLE_TYPE) ORDER BY X.CPERIOD, X.CPARKING_ID", poParam)
        End Function

        Public Function getCmbTenant(poParam As PAT00100DTO) As List(Of PAT00100Common.PAT00100CommonDTO)
            ' Lists tenants of the unit CUNIT_ID only, so the unit is chosen before the tenant.
            Return DbHelper.Query(Of PAT00100Common.PAT00100CommonDTO)("SELECT X.CTENANT_ID, X.CTENANT_NAME, X.CUNIT_ID FROM TENANT X " &
                PAM00100CLS.USER_SEES & "AND X.CUNIT_ID = @CUNIT_ID ORDER BY X.CTENANT_ID", poParam)
        End Function

        Public Function getCmbUnit(poParam As PAT00100DTO) As List(Of PAT00100Common.PAT00100CommonDTO)
            ' Returns each unit that USER_SEES allows, with its building id alongside the code and
            ' name.
            Return DbHelper.Query(Of PAT00100Common.PAT00100CommonDTO)("SELECT X.CBUILDING_ID, X.CUNIT_ID, X.CUNIT_NAME FROM UNIT X " &
                PAM00100CLS.USER_SEES & "ORDER BY X.CUNIT_ID", poParam)
        End Function

        Public Function getCmbVehicleType(poParam As PAT00100DTO) As List(Of PAT00100Common.ComboboxDTO)
            Return DbHelper.Query(Of PAT00100Common.ComboboxDTO)(PAM00100CLS.VEHICLE_TYPE_LIST, poParam)
        End Function

        ''' <summary>The periods the tenant's unit has vehicles of the type registered in, the latest first.</summary>
        Public Function getParkingPeriodList(poParam As PAT00100DTO) As List(Of PAT00100Common.ComboboxDTO)
            ' CPERIOD fills both CCODE and CNAME. DESC on the fixed-width yyyyMM text gives the
            ' latest month first, so 202405 comes before 202312.
            Return DbHelper.Query(Of PAT00100Common.ComboboxDTO)("SELECT DISTINCT CPERIOD AS CCODE, CPERIOD AS CNAME FROM PA_PARKING " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE AND CTENANT_ID = @CTENANT_ID AND CUNIT_ID = @CUNIT_ID ORDER BY CPERIOD DESC", poParam)
        End Function

    End Class

End Namespace
