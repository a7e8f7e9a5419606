Imports IXVEVIKBack

Namespace BPM00200Back

    ''' <summary>A tenant's discount for one vehicle type at one unit (table TENANT_DISCOUNT); CUSER_ID is only passed by the lists.</summary>
    Public Class BPM00202DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTENANT_ID As String
        Public Property CUNIT_ID As String
        Public Property CVEHICLE_TYPE As String
        ''' <summary>
        ''' The name comes from PA_VEHICLE_TYPE through the join in SELECT_DISCOUNT and is never
        ''' written by R_Save.
        ''' </summary>
        Public Property CVEHICLE_TYPE_NAME As String
        Public Property CUNIT_TYPE As String
        ''' <summary>
        ''' NDISCOUNT is stored as given, with no range check in this class.
        ''' </summary>
        Public Property NDISCOUNT As Decimal
        Public Property CUSER_ID As String
    End Class

    Public Class BPM00202CLS

        ''' <summary>
        ''' The LEFT JOIN keeps a discount whose vehicle type row is missing, with its name empty.
        ''' The join also requires the same company and property, so a vehicle type code of another
        ''' property does not supply a name.
        ''' </summary>
        Private Const SELECT_DISCOUNT As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CUNIT_ID, CVEHICLE_TYPE, CVEHICLE_TYPE_NAME, CUNIT_TYPE, NDISCOUNT " &
            "FROM TENANT_DISCOUNT LEFT JOIN PA_VEHICLE_TYPE USING (CCOMPANY_ID, CPROPERTY_ID, CVEHICLE_TYPE) "
        ''' <summary>
        ''' There is one discount per tenant, unit and vehicle type. CUNIT_TYPE is outside the key
        ''' and is rewritten on each edit.
        ''' </summary>
        Private Const BY_KEY As String =
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID AND CUNIT_ID = @CUNIT_ID AND CVEHICLE_TYPE = @CVEHICLE_TYPE"

        Public Function R_GetRecord(poEntity As BPM00202DTO) As BPM00202DTO
            Return DbHelper.GetRecord(Of BPM00202DTO)(SELECT_DISCOUNT & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00202DTO, poCRUDMode As eCRUDMode) As BPM00202DTO
            ' Only CUNIT_TYPE and NDISCOUNT change on update, so a different unit or vehicle type
            ' needs a new record.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_DISCOUNT & BY_KEY,
                "INSERT INTO TENANT_DISCOUNT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CUNIT_ID, CVEHICLE_TYPE, CUNIT_TYPE, NDISCOUNT) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTENANT_ID, @CUNIT_ID, @CVEHICLE_TYPE, @CUNIT_TYPE, @NDISCOUNT)",
                "UPDATE TENANT_DISCOUNT SET CUNIT_TYPE = @CUNIT_TYPE, NDISCOUNT = @NDISCOUNT " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00202DTO)
            DbHelper.Execute("DELETE FROM TENANT_DISCOUNT " & BY_KEY, poEntity)
        End Sub

        ''' <summary>The active vehicle types of the property.</summary>
        Public Function getCmbVehicleType(poEntity As BPM00202DTO) As List(Of BPM00200Common.ComboboxDTO)
            ' The filter is CPROPERTY_ID with no company condition. LACTIVE = 1 hides inactive
            ' types from the pick-list, though discounts already on them still show in the list
            ' through the LEFT JOIN.
            Return DbHelper.Query(Of BPM00200Common.ComboboxDTO)(
                "SELECT CVEHICLE_TYPE AS CCODE, CVEHICLE_TYPE_NAME AS CNAME FROM PA_VEHICLE_TYPE WHERE CPROPERTY_ID = @CPROPERTY_ID AND LACTIVE = 1 " &
                "ORDER BY CVEHICLE_TYPE", poEntity)
        End Function

        ''' <summary>The tenant's discounts in the property, of one unit and one unit type when they are given.</summary>
        Public Function getTenantDiscountList(poEntity As BPM00202DTO) As List(Of BPM00200Common.BPM00200StreamDTO)
            ' For example, with CUNIT_ID Nothing, IFNULL yields '' and the first test passes for
            ' every unit. With CUNIT_TYPE set to SHOP, only that type remains. There is no company
            ' condition here either.
            Return DbHelper.Query(Of BPM00200Common.BPM00200StreamDTO)(
                SELECT_DISCOUNT & "WHERE CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID AND (IFNULL(@CUNIT_ID, '') = '' OR CUNIT_ID = @CUNIT_ID) " &
                "AND (IFNULL(@CUNIT_TYPE, '') = '' OR CUNIT_TYPE = @CUNIT_TYPE) ORDER BY CUNIT_ID, CVEHICLE_TYPE", poEntity)
        End Function

    End Class

End Namespace
