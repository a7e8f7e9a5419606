Imports IXVEVIKBack

Namespace PAM00100Common

    ''' <summary>
    ''' CCODE and CNAME pair for the property and vehicle-type pick-lists.
    ''' </summary>
    Public Class ComboboxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the parking price list of a property.</summary>
    Public Class PAM00100CommonDTO
        ''' <summary>
        ''' Mirrors the columns SELECT_PRICE returns, so each getParkingPriceList row maps onto it
        ''' by name.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVEHICLE_TYPE As String
        ''' <summary>
        ''' Null when the price's vehicle type has no PA_VEHICLE_TYPE row, since the name arrives
        ''' through a LEFT JOIN.
        ''' </summary>
        Public Property CVEHICLE_TYPE_NAME As String
        Public Property NPRICE As Decimal
    End Class

End Namespace

Namespace PAM00100Back

    ''' <summary>The parking setup of a property: its number of parking slots and its parking terms.</summary>
    Public Class PAM00100DTO
        Public Property CCOMPANY_ID As String
        ''' <summary>
        ''' Not a PA_SETUP column and not used by the setup statements. Queries built on USER_SEES,
        ''' such as getCmbVehicleType, bind it.
        ''' </summary>
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' Filled from PROPERTY by the LEFT JOIN on reads; R_Save never writes it.
        ''' </summary>
        Public Property CPROPERTY_NAME As String
        ''' <summary>
        ''' Stored as given; no statement here compares it with quotas or prices.
        ''' </summary>
        Public Property NPARKING_SLOT As Integer
        Public Property CTERM_CONDITION As String
    End Class

    ''' <summary>The parking price of one vehicle type of a property.</summary>
    Public Class PAM00101DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        Public Property NPRICE As Decimal
    End Class

    ''' <summary>A vehicle type of a property.</summary>
    Public Class PAM00102DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        ''' <summary>
        ''' An inactive vehicle type stays in PA_VEHICLE_TYPE but drops out of VEHICLE_TYPE_LIST,
        ''' which keeps only LACTIVE = 1.
        ''' </summary>
        Public Property LACTIVE As Boolean
    End Class

    ''' <summary>A unit type of a property.</summary>
    Public Class PAM00103DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CUNIT_TYPE As String
        Public Property CUNIT_TYPE_NAME As String
        ''' <summary>
        ''' Inactive unit types are left out of AVAILABLE_UNIT_TYPE in PAM00200, so they can no
        ''' longer be assigned to a quota.
        ''' </summary>
        Public Property LACTIVE As Boolean
    End Class

    ''' <summary>
    ''' Reads and saves the parking setup row of a property. It also holds USER_SEES and
    ''' VEHICLE_TYPE_LIST, which PAM00101CLS and PAM00200 reuse.
    ''' </summary>
    Public Class PAM00100CLS

        ''' <summary>Rows X of the property CPROPERTY_ID, when the user CUSER_ID sees it.</summary>
        Friend Const USER_SEES As String =
            "JOIN USER_PROPERTY U ON U.CCOMPANY_ID = X.CCOMPANY_ID AND U.CPROPERTY_ID = X.CPROPERTY_ID AND U.CUSER_ID = @CUSER_ID " &
            "WHERE X.CPROPERTY_ID = @CPROPERTY_ID "
        ''' <summary>
        ''' Relies on USER_SEES ending inside a WHERE clause, so the active test follows with AND.
        ''' The queried table must carry the alias X that USER_SEES refers to. If the user has no
        ''' USER_PROPERTY row for the property, the list is empty.
        ''' </summary>
        Friend Const VEHICLE_TYPE_LIST As String =
            "SELECT X.CVEHICLE_TYPE AS CCODE, X.CVEHICLE_TYPE_NAME AS CNAME FROM PA_VEHICLE_TYPE X " & USER_SEES & "AND X.LACTIVE = 1 ORDER BY X.CVEHICLE_TYPE"

        ''' <summary>
        ''' Keyed by company and property only. The LEFT JOIN adds the property name and still
        ''' returns the setup row when PROPERTY has no match.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, P.CPROPERTY_NAME, X.NPARKING_SLOT, X.CTERM_CONDITION FROM PA_SETUP X " &
            "LEFT JOIN PROPERTY P ON P.CCOMPANY_ID = X.CCOMPANY_ID AND P.CPROPERTY_ID = X.CPROPERTY_ID " &
            "WHERE X.CCOMPANY_ID = @CCOMPANY_ID AND X.CPROPERTY_ID = @CPROPERTY_ID"

        ''' <summary>
        ''' Uses DbHelper.USER_PROPERTY_LIST, unlike the vendor programs, which use
        ''' OSLists.PROPERTY_LIST.
        ''' </summary>
        Public Function GetCmbProperty(poParam As PAM00100DTO) As List(Of PAM00100Common.ComboboxDTO)
            Return DbHelper.Query(Of PAM00100Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function R_GetRecord(poEntity As PAM00100DTO) As PAM00100DTO
            Return DbHelper.GetRecord(Of PAM00100DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update writes slot count and terms only; company and property identify the row and
        ''' are never rewritten.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00100DTO, poCRUDMode As eCRUDMode) As PAM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO PA_SETUP (CCOMPANY_ID, CPROPERTY_ID, NPARKING_SLOT, CTERM_CONDITION) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @NPARKING_SLOT, @CTERM_CONDITION)",
                "UPDATE PA_SETUP SET NPARKING_SLOT = @NPARKING_SLOT, CTERM_CONDITION = @CTERM_CONDITION WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID")
        End Function

    End Class

    Public Class PAM00101CLS

        ''' <summary>
        ''' Names the price table X and ends with a space, so either BY_KEY (one row) or USER_SEES
        ''' (a list) can follow it.
        ''' </summary>
        Private Const SELECT_PRICE As String =
            "SELECT X.CCOMPANY_ID, X.CPROPERTY_ID, X.CVEHICLE_TYPE, V.CVEHICLE_TYPE_NAME, X.NPRICE FROM PA_PARKING_PRICE X " &
            "LEFT JOIN PA_VEHICLE_TYPE V ON V.CCOMPANY_ID = X.CCOMPANY_ID AND V.CPROPERTY_ID = X.CPROPERTY_ID AND V.CVEHICLE_TYPE = X.CVEHICLE_TYPE "
        Private Const BY_KEY As String = "WHERE X.CCOMPANY_ID = @CCOMPANY_ID AND X.CPROPERTY_ID = @CPROPERTY_ID AND X.CVEHICLE_TYPE = @CVEHICLE_TYPE"

        Public Function R_GetRecord(poEntity As PAM00101DTO) As PAM00101DTO
            Return DbHelper.GetRecord(Of PAM00101DTO)(SELECT_PRICE & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' Only NPRICE can be updated; a price for another vehicle type is a separate row keyed by
        ''' CVEHICLE_TYPE.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00101DTO, poCRUDMode As eCRUDMode) As PAM00101DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_PRICE & BY_KEY,
                "INSERT INTO PA_PARKING_PRICE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, NPRICE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVEHICLE_TYPE, @NPRICE)",
                "UPDATE PA_PARKING_PRICE SET NPRICE = @NPRICE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE")
        End Function

        ''' <summary>
        ''' Deletes the price row alone; the vehicle type itself stays in PA_VEHICLE_TYPE.
        ''' </summary>
        Public Sub R_Delete(poEntity As PAM00101DTO)
            DbHelper.Execute("DELETE FROM PA_PARKING_PRICE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE", poEntity)
        End Sub

        ''' <summary>
        ''' SELECT_PRICE plus USER_SEES lists every price of CPROPERTY_ID, but only when CUSER_ID
        ''' has that property in USER_PROPERTY; otherwise the list is empty. Prices of inactive
        ''' vehicle types still show, because only VEHICLE_TYPE_LIST tests LACTIVE.
        ''' </summary>
        Public Function getParkingPriceList(poParam As PAM00101DTO) As List(Of PAM00100Common.PAM00100CommonDTO)
            Return DbHelper.Query(Of PAM00100Common.PAM00100CommonDTO)(SELECT_PRICE & PAM00100CLS.USER_SEES & "ORDER BY X.CVEHICLE_TYPE", poParam)
        End Function

        ''' <summary>The active vehicle types of the property.</summary>
        Public Function getCmbVehicleType(poParam As PAM00100DTO) As List(Of PAM00100Common.ComboboxDTO)
            ' Binds CUSER_ID and CPROPERTY_ID from the PAM00100DTO that VEHICLE_TYPE_LIST refers
            ' to.
            Return DbHelper.Query(Of PAM00100Common.ComboboxDTO)(PAM00100CLS.VEHICLE_TYPE_LIST, poParam)
        End Function

    End Class

    ''' <summary>
    ''' R_Save writes LACTIVE on both insert and update, and that flag decides whether a type
    ''' appears in VEHICLE_TYPE_LIST.
    ''' </summary>
    Public Class PAM00102CLS

        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME, LACTIVE FROM PA_VEHICLE_TYPE " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE"

        Public Function R_GetRecord(poEntity As PAM00102DTO) As PAM00102DTO
            Return DbHelper.GetRecord(Of PAM00102DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update changes name and LACTIVE; company, property and vehicle type identify the
        ''' row.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00102DTO, poCRUDMode As eCRUDMode) As PAM00102DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO PA_VEHICLE_TYPE (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVEHICLE_TYPE, @CVEHICLE_TYPE_NAME, @LACTIVE)",
                "UPDATE PA_VEHICLE_TYPE SET CVEHICLE_TYPE_NAME = @CVEHICLE_TYPE_NAME, LACTIVE = @LACTIVE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE")
        End Function

    End Class

    ''' <summary>
    ''' Works like PAM00102CLS for unit types. The LACTIVE saved here decides whether PAM00200 can
    ''' still assign the type to a quota.
    ''' </summary>
    Public Class PAM00103CLS

        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CUNIT_TYPE, CUNIT_TYPE_NAME, LACTIVE FROM PA_UNIT_TYPE " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CUNIT_TYPE = @CUNIT_TYPE"

        Public Function R_GetRecord(poEntity As PAM00103DTO) As PAM00103DTO
            Return DbHelper.GetRecord(Of PAM00103DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update changes name and LACTIVE only; the three key columns stay as they are.
        ''' </summary>
        Public Function R_Save(poEntity As PAM00103DTO, poCRUDMode As eCRUDMode) As PAM00103DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO PA_UNIT_TYPE (CCOMPANY_ID, CPROPERTY_ID, CUNIT_TYPE, CUNIT_TYPE_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CUNIT_TYPE, @CUNIT_TYPE_NAME, @LACTIVE)",
                "UPDATE PA_UNIT_TYPE SET CUNIT_TYPE_NAME = @CUNIT_TYPE_NAME, LACTIVE = @LACTIVE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CUNIT_TYPE = @CUNIT_TYPE")
        End Function

    End Class

End Namespace
