Imports IXVEVIKBack

Namespace OSI00200Common

    ''' <summary>A row of the property or vendor list, or a product of the grid with the storage id of its image.</summary>
    Public Class OSI00200CommonDTO
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property NPRICE As Decimal
        Public Property CSTORAGE_ID As String
    End Class

End Namespace

Namespace OSI00200Back

    ''' <summary>The lists' filter; as the answer of GetImageFromStorage, one stored image.</summary>
    Public Class OSI00200DTO
        Inherits OSVendorFilter
        Public Property CSTORAGE_ID As String
        Public Property OIMAGE As Byte()
    End Class

    Public Class OSI00200CLS

        Public Function GetImageFromStorage(pcStorageId As String) As OSI00200DTO
            Return DbHelper.GetRecord(Of OSI00200DTO)("SELECT CSTORAGE_ID, OIMAGE FROM IMAGE_STORAGE WHERE CSTORAGE_ID = @CSTORAGE_ID",
                                                     New OSI00200DTO With {.CSTORAGE_ID = pcStorageId})
        End Function

        Public Function GetCmbProperty(poParam As OSI00200DTO) As List(Of OSI00200Common.OSI00200CommonDTO)
            Return DbHelper.Query(Of OSI00200Common.OSI00200CommonDTO)(OSLists.PROPERTY_LIST, poParam)
        End Function

        Public Function GetCmbVendor(poParam As OSI00200DTO) As List(Of OSI00200Common.OSI00200CommonDTO)
            Return DbHelper.Query(Of OSI00200Common.OSI00200CommonDTO)(OSLists.VENDOR_LIST, poParam)
        End Function

        ''' <summary>The vendor's products, each with the storage id of its image.</summary>
        Public Function GetGridList(poParam As OSI00200DTO) As List(Of OSI00200Common.OSI00200CommonDTO)
            Return DbHelper.Query(Of OSI00200Common.OSI00200CommonDTO)(
                "SELECT CPRODUCT_ID AS CCODE, CPRODUCT_NAME AS CNAME, NPRICE, CSTORAGE_ID FROM VENDOR_PRODUCT WHERE CCOMPANY_ID = @CCOMPANY_ID " &
                "AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID ORDER BY CPRODUCT_ID", poParam)
        End Function

    End Class

End Namespace
