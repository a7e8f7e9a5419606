Imports IXVEVIKBack

Namespace PMI00100Common

    ''' <summary>
    ''' A pick-list row, filled from columns named CCODE and CNAME.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    Public Class PMI00100CommonDTO
        Inherits PMPackageRow
    End Class

End Namespace

Namespace PMI00100Back

    ''' <summary>
    ''' Adds nothing to PMPackageFilter, so the inquiry filters only on what that class carries; the
    ''' queries below apply its tower range.
    ''' </summary>
    Public Class PMI00100DTO
        Inherits PMPackageFilter
    End Class

    ''' <summary>Packages in: the packages received, their items and images, and the inquiry's pick-lists.</summary>
    Public Class PMI00100CLS

        Public Function GetImageFromStorage(pcStorageId As String) As PMI00100DTO
            ' Wraps pcStorageId in a filter DTO so PMPackage.IMAGE can read @CSTORAGE_ID; the row
            ' comes back as a PMI00100DTO.
            Return DbHelper.GetRecord(Of PMI00100DTO)(PMPackage.IMAGE, New PMI00100DTO With {.CSTORAGE_ID = pcStorageId})
        End Function

        Public Function GetCmbPackageCategory(pcLangId As String) As List(Of PMI00100Common.ComboBoxDTO)
            ' Returns the codes of the PACKAGE_CATEGORY group in the language pcLangId;
            ' GetCmbPackagePosition does the same for PACKAGE_POSITION.
            Return DbHelper.CodeList(Of PMI00100Common.ComboBoxDTO)("PACKAGE_CATEGORY", pcLangId)
        End Function

        Public Function GetCmbPackagePosition(pcLangId As String) As List(Of PMI00100Common.ComboBoxDTO)
            Return DbHelper.CodeList(Of PMI00100Common.ComboBoxDTO)("PACKAGE_POSITION", pcLangId)
        End Function

        Public Function GetCmbTower(pcPropertyId As String) As List(Of PMI00100Common.ComboBoxDTO)
            ' The anonymous object supplies only @CPROPERTY_ID, the one value PMPackage.TOWER_LIST
            ' gets.
            Return DbHelper.Query(Of PMI00100Common.ComboBoxDTO)(PMPackage.TOWER_LIST, New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function GetCmbProperty(poParam As PMI00100DTO) As List(Of PMI00100Common.PMI00100CommonDTO)
            Return DbHelper.Query(Of PMI00100Common.PMI00100CommonDTO)(PMPackage.PROPERTY_LIST, poParam)
        End Function

        Public Function GetGridHeaderList(poParam As PMI00100DTO) As List(Of PMI00100Common.PMI00100CommonDTO)
            ' Uses the same PACKAGES query and tower range as getPackageInReport, so the grid and
            ' the report show the same packages; only the order differs.
            Return DbHelper.Query(Of PMI00100Common.PMI00100CommonDTO)(
                PMPackage.PACKAGES & PMPackage.InRange("P.CBUILDING_ID", "TOWER") & " ORDER BY P.CREFERENCE_NO", poParam)
        End Function

        Public Function GetGridDetailList(pcReferenceNo As String) As List(Of PMI00100Common.PMI00100CommonDTO)
            ' Returns the items of the one package pcReferenceNo, via PMPackage.ITEMS.
            Return DbHelper.Query(Of PMI00100Common.PMI00100CommonDTO)(PMPackage.ITEMS, New With {.CREFERENCE_NO = pcReferenceNo})
        End Function

        ''' <summary>The packages received, by tower, unit and receive date.</summary>
        Public Function getPackageInReport(poParam As PMI00100DTO) As List(Of PMI00100Common.PMI00100CommonDTO)
            ' Sorted for a tower-by-unit layout, with the oldest receipt first within a unit.
            Return DbHelper.Query(Of PMI00100Common.PMI00100CommonDTO)(
                PMPackage.PACKAGES & PMPackage.InRange("P.CBUILDING_ID", "TOWER") & " ORDER BY P.CBUILDING_ID, P.CUNIT_ID, P.CRECEIVE_DATE", poParam)
        End Function

    End Class

End Namespace
