Imports IXVEVIKBack

Namespace OSI00100Common

    ''' <summary>A row of the property, vendor or product list.</summary>
    Public Class OSI00100CommonDTO
        ''' <summary>
        ''' CCODE and CNAME take the id and name of a property, vendor or product, since each list
        ''' query renames its own columns to these two.
        ''' </summary>
        Public Property CCODE As String
        Public Property CNAME As String
        ''' <summary>
        ''' Only GetProductList selects a price; the property and vendor list queries return no
        ''' NPRICE column.
        ''' </summary>
        Public Property NPRICE As Decimal
    End Class

End Namespace

Namespace OSI00100Back

    ''' <summary>One product CPRODUCT_ID that vendor CVENDOR_ID sells at property CPROPERTY_ID; also the lists' filter.</summary>
    Public Class OSI00100DTO
        Inherits OSVendorFilter
        ''' <summary>
        ''' Together with the inherited CCOMPANY_ID, CPROPERTY_ID and CVENDOR_ID, CPRODUCT_ID is the
        ''' fourth key column of a VENDOR_PRODUCT row.
        ''' </summary>
        Public Property CPRODUCT_ID As String
        Public Property CPRODUCT_NAME As String
        Public Property NPRICE As Decimal
    End Class

    Public Class OSI00100CLS

        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CPRODUCT_ID, CPRODUCT_NAME, NPRICE FROM VENDOR_PRODUCT " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID AND CPRODUCT_ID = @CPRODUCT_ID"

        Public Function R_GetRecord(poEntity As OSI00100DTO) As OSI00100DTO
            Return DbHelper.GetRecord(Of OSI00100DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The UPDATE rewrites only name and price, and the four key columns appear only in its
        ''' WHERE. Giving a product another id or vendor therefore means saving a new row, not
        ''' updating the old one.
        ''' </summary>
        Public Function R_Save(poEntity As OSI00100DTO, poCRUDMode As eCRUDMode) As OSI00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO VENDOR_PRODUCT (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CPRODUCT_ID, CPRODUCT_NAME, NPRICE) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVENDOR_ID, @CPRODUCT_ID, @CPRODUCT_NAME, @NPRICE)",
                "UPDATE VENDOR_PRODUCT SET CPRODUCT_NAME = @CPRODUCT_NAME, NPRICE = @NPRICE " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID AND CPRODUCT_ID = @CPRODUCT_ID")
        End Function

        Public Function GetCmbProperty(poParam As OSI00100DTO) As List(Of OSI00100Common.OSI00100CommonDTO)
            Return DbHelper.Query(Of OSI00100Common.OSI00100CommonDTO)(OSLists.PROPERTY_LIST, poParam)
        End Function

        ''' <summary>
        ''' CFILTER is read from poParam, and VENDOR_LIST wraps it in IFNULL, so a null filter
        ''' behaves like an empty one.
        ''' </summary>
        Public Function GetVendorList(poParam As OSI00100DTO) As List(Of OSI00100Common.OSI00100CommonDTO)
            Return DbHelper.Query(Of OSI00100Common.OSI00100CommonDTO)(OSLists.VENDOR_LIST, poParam)
        End Function

        Public Function GetProductList(poParam As OSI00100DTO) As List(Of OSI00100Common.OSI00100CommonDTO)
            ' CCOMPANY_ID, CPROPERTY_ID and CVENDOR_ID must be set on poParam; the rows come back
            ' ordered by product id.
            Return DbHelper.Query(Of OSI00100Common.OSI00100CommonDTO)(
                "SELECT CPRODUCT_ID AS CCODE, CPRODUCT_NAME AS CNAME, NPRICE FROM VENDOR_PRODUCT WHERE CCOMPANY_ID = @CCOMPANY_ID " &
                "AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID ORDER BY CPRODUCT_ID", poParam)
        End Function

    End Class

End Namespace
