Imports IXVEVIKBack

Namespace BPM00200Common

    ''' <summary>A row of the tenant, tenant-property, tenant-document or tenant-discount list, or of the property pick-list.</summary>
    Public Class BPM00200StreamDTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CUNIT_NAME As String
        Public Property CDOC_NO As String
        Public Property CDOC_NAME As String
        Public Property CUNIT_TYPE As String
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        ''' <summary>
        ''' Only the discount list fills the vehicle and NDISCOUNT fields, and the other lists leave
        ''' them unset.
        ''' </summary>
        Public Property NDISCOUNT As Decimal
    End Class

    ''' <summary>
    ''' This is a plain code/name pair, filled by queries that alias their columns to CCODE and
    ''' CNAME, such as getCmbVehicleType.
    ''' </summary>
    Public Class ComboboxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace BPM00200Back

    ''' <summary>One tenant of a property (table TENANT) and the unit it rents; CUSER_ID filters the property pick-list.</summary>
    Public Class BPM00200DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CBUILDING_ID As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        ''' <summary>
        ''' CUSER_ID is not a TENANT column and is named by no insert or update. It reaches only
        ''' PROPERTY_PICK_LIST.
        ''' </summary>
        Public Property CUSER_ID As String
    End Class

    Public Class BPM00200CLS

        ''' <summary>
        ''' Both joins are LEFT, so a tenant whose property or unit row is missing still appears,
        ''' with CPROPERTY_NAME or CUNIT_NAME empty. The unit join matches all five columns, so a
        ''' unit id found in another building or floor does not match. The trailing space lets a
        ''' WHERE clause be appended.
        ''' </summary>
        Private Const SELECT_TENANT As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID, CUNIT_NAME " &
            "FROM TENANT LEFT JOIN PROPERTY USING (CCOMPANY_ID, CPROPERTY_ID) LEFT JOIN UNIT USING (CCOMPANY_ID, CPROPERTY_ID, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) "
        ''' <summary>
        ''' A tenant is keyed per property, so one CTENANT_ID can have a row in several properties
        ''' of a company, and GetTenantPropertyList gathers those rows.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID"

        Public Function R_GetRecord(poEntity As BPM00200DTO) As BPM00200DTO
            Return DbHelper.GetRecord(Of BPM00200DTO)(SELECT_TENANT & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00200DTO, poCRUDMode As eCRUDMode) As BPM00200DTO
            ' The update rewrites the name and the building, floor and unit, but never the key, so
            ' moving a tenant to another property takes a new record.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_TENANT & BY_KEY,
                "INSERT INTO TENANT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CTENANT_NAME, CBUILDING_ID, CFLOOR_ID, CUNIT_ID) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTENANT_ID, @CTENANT_NAME, @CBUILDING_ID, @CFLOOR_ID, @CUNIT_ID)",
                "UPDATE TENANT SET CTENANT_NAME = @CTENANT_NAME, CBUILDING_ID = @CBUILDING_ID, CFLOOR_ID = @CFLOOR_ID, CUNIT_ID = @CUNIT_ID " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00200DTO)
            ' Only the TENANT row is deleted. TENANT_DOCUMENT and TENANT_DISCOUNT rows have their
            ' own R_Delete in BPM00201CLS and BPM00202CLS.
            DbHelper.Execute("DELETE FROM TENANT " & BY_KEY, poEntity)
        End Sub

        ''' <summary>
        ''' Rows are matched on CPROPERTY_ID alone, with no company condition, and come back in
        ''' tenant-id order.
        ''' </summary>
        Public Function GetTenantList(pcPropertyId As String) As List(Of BPM00200Common.BPM00200StreamDTO)
            Return DbHelper.Query(Of BPM00200Common.BPM00200StreamDTO)(
                SELECT_TENANT & "WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CTENANT_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The properties (and units) of the company of pcPropertyId where the tenant rents.</summary>
        Public Function GetTenantPropertyList(pcPropertyId As String, pcTenantId As String) As List(Of BPM00200Common.BPM00200StreamDTO)
            ' The subquery turns the property id into its company. For example, with P1 in company
            ' C1 and tenant T1 renting in P1 and P2 of C1, this returns two rows, P1 then P2. A
            ' property id found in no company yields an empty list.
            Return DbHelper.Query(Of BPM00200Common.BPM00200StreamDTO)(
                SELECT_TENANT & "WHERE CTENANT_ID = @CTENANT_ID AND CCOMPANY_ID IN (SELECT CCOMPANY_ID FROM PROPERTY WHERE CPROPERTY_ID = @CPROPERTY_ID) " &
                "ORDER BY CPROPERTY_ID", New With {.CPROPERTY_ID = pcPropertyId, .CTENANT_ID = pcTenantId})
        End Function

        Public Function GetTenantDocList(pcPropertyId As String, pcTenantId As String) As List(Of BPM00200Common.BPM00200StreamDTO)
            ' Rows come from TENANT_DOCUMENT without joins, so the name and unit fields of the
            ' returned rows stay empty.
            Return DbHelper.Query(Of BPM00200Common.BPM00200StreamDTO)(
                "SELECT CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CDOC_NO, CDOC_NAME FROM TENANT_DOCUMENT " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID ORDER BY CDOC_NO", New With {.CPROPERTY_ID = pcPropertyId, .CTENANT_ID = pcTenantId})
        End Function

        ''' <summary>The company's properties the user sees (all of them when no user is given).</summary>
        Public Function GetCmbProperty(poEntity As BPM00200DTO) As List(Of BPM00200Common.BPM00200StreamDTO)
            ' poEntity supplies only CCOMPANY_ID and CUSER_ID to PROPERTY_PICK_LIST, which is
            ' public and can be reused elsewhere.
            Return DbHelper.Query(Of BPM00200Common.BPM00200StreamDTO)(PROPERTY_PICK_LIST, poEntity)
        End Function

        ''' <summary>The property pick-list: a company's properties, those of USER_PROPERTY for CUSER_ID when one is given.</summary>
        Public Const PROPERTY_PICK_LIST As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME FROM PROPERTY P WHERE CCOMPANY_ID = @CCOMPANY_ID AND (IFNULL(@CUSER_ID, '') = '' " &
            "OR EXISTS (SELECT 1 FROM USER_PROPERTY U WHERE U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID AND U.CUSER_ID = @CUSER_ID)) " &
            "ORDER BY CPROPERTY_ID"

    End Class

End Namespace
