Imports IXVEVIKBack

Namespace PMI00200Common

    ''' <summary>
    ''' Adds nothing to PMPackageRow; the rows of the grids and the report use it.
    ''' </summary>
    Public Class PMI00200CommonDTO
        Inherits PMPackageRow
    End Class

End Namespace

Namespace PMI00200Common.DTO

    ''' <summary>
    ''' A pick-list row filled from columns named CCODE and CNAME, as in PMI00100.
    ''' </summary>
    Public Class PMI00200ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>The streaming-context keys of PMI00200.</summary>
    Public Class ContextConstant
        ''' <summary>
        ''' Each value equals its constant's name and, where one exists, the name of a filter
        ''' property such as CFROM_FLOOR, so a key and its property must be renamed together.
        ''' </summary>
        Public Const CLANG_ID As String = "CLANG_ID"
        Public Const CCOMPANY_ID As String = "CCOMPANY_ID"
        Public Const CUSER_LOGIN As String = "CUSER_LOGIN"
        Public Const CREFERENCE_NO As String = "CREFERENCE_NO"
        Public Const CPROPERTY_ID As String = "CPROPERTY_ID"
        Public Const CFROM_TOWER As String = "CFROM_TOWER"
        Public Const CTO_TOWER As String = "CTO_TOWER"
        Public Const CFROM_FLOOR As String = "CFROM_FLOOR"
        Public Const CTO_FLOOR As String = "CTO_FLOOR"
        Public Const CFROM_LOBBY As String = "CFROM_LOBBY"
        Public Const CTO_LOBBY As String = "CTO_LOBBY"
        Public Const CFROM_TYPE As String = "CFROM_TYPE"
        Public Const CTO_TYPE As String = "CTO_TYPE"
        Public Const CFROM_POSITION As String = "CFROM_POSITION"
        Public Const CTO_POSITION As String = "CTO_POSITION"
        Public Const CFROM_CATEGORY As String = "CFROM_CATEGORY"
        Public Const CTO_CATEGORY As String = "CTO_CATEGORY"
        Public Const CFROM_DATE As String = "CFROM_DATE"
        Public Const CTO_DATE As String = "CTO_DATE"
        Public Const CTRX_STATUS_CODE As String = "CTRX_STATUS_CODE"
        Public Const LUSE_DATE As String = "LUSE_DATE"
        Public Const CDATE_OPTION As String = "CDATE_OPTION"
        Public Const CUNIT_GROUP As String = "CUNIT_GROUP"
        Public Const LPACKED As String = "LPACKED"
        Public Const LFILTER_CUNIT_GROUP As String = "LFILTER_CUNIT_GROUP"
    End Class

End Namespace

Namespace PMI00200Back

    Public Class PMI00200DTO
        Inherits PMPackageFilter
        ''' <summary>
        ''' Each CFROM_/CTO_ pair shares its suffix with an InRange name in GetGridHeaderList: FLOOR
        ''' for P.CFLOOR_ID, LOBBY for P.CLOBBY_ID, TYPE for U.CUNIT_TYPE, POSITION for
        ''' P.CPOSITION_ID and CATEGORY for P.CCATEGORY_ID.
        ''' </summary>
        Public Property CFROM_FLOOR As String
        Public Property CTO_FLOOR As String
        Public Property CFROM_LOBBY As String
        Public Property CTO_LOBBY As String
        Public Property CFROM_TYPE As String
        Public Property CTO_TYPE As String
        Public Property CFROM_POSITION As String
        Public Property CTO_POSITION As String
        Public Property CFROM_CATEGORY As String
        Public Property CTO_CATEGORY As String
        ''' <summary>
        ''' Read only when LFILTER_CUNIT_GROUP is True; otherwise any group passes.
        ''' </summary>
        Public Property CUNIT_GROUP As String
        ''' <summary>True: only the packages packed for hand-over.</summary>
        Public Property LPACKED As Boolean
        ''' <summary>True: only the packages of units in group CUNIT_GROUP.</summary>
        Public Property LFILTER_CUNIT_GROUP As Boolean
    End Class

    ''' <summary>Packages out: the packages to hand over and handed over, their items and images, and the inquiry's pick-lists.</summary>
    Public Class PMI00200CLS

        Public Function GetImageFromStorage(pcStorageId As String) As PMI00200DTO
            ' Wraps pcStorageId in a filter DTO so PMPackage.IMAGE can read @CSTORAGE_ID.
            Return DbHelper.GetRecord(Of PMI00200DTO)(PMPackage.IMAGE, New PMI00200DTO With {.CSTORAGE_ID = pcStorageId})
        End Function

        Public Function GetCmbPackageCategory(pcLangId As String) As List(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)
            ' Returns the PACKAGE_CATEGORY codes in pcLangId; GetCmbPackagePosition reads
            ' PACKAGE_POSITION the same way.
            Return DbHelper.CodeList(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)("PACKAGE_CATEGORY", pcLangId)
        End Function

        Public Function GetCmbPackagePosition(pcLangId As String) As List(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)
            Return DbHelper.CodeList(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)("PACKAGE_POSITION", pcLangId)
        End Function

        Public Function GetCmbTower(pcPropertyId As String) As List(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)
            ' Returns the towers of one property, with the anonymous object giving @CPROPERTY_ID.
            Return DbHelper.Query(Of PMI00200Common.DTO.PMI00200ComboBoxDTO)(PMPackage.TOWER_LIST, New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function GetCmbProperty(poParam As PMI00200DTO) As List(Of PMI00200Common.PMI00200CommonDTO)
            ' Reads PMPackage.PROPERTY_LIST into package rows rather than pick-list rows.
            Return DbHelper.Query(Of PMI00200Common.PMI00200CommonDTO)(PMPackage.PROPERTY_LIST, poParam)
        End Function

        Public Function GetGridHeaderList(poParam As PMI00200DTO) As List(Of PMI00200Common.PMI00200CommonDTO)
            ' All six ranges and the two flags are ANDed onto PACKAGES; the use of U.CUNIT_TYPE
            ' shows that PACKAGES joins a unit as U. A False flag switches its test off:
            ' LFILTER_CUNIT_GROUP False with CUNIT_GROUP 'A' keeps every group. LPACKED False
            ' keeps packed and unpacked packages alike, while LPACKED True keeps only P.LPACKED =
            ' 1. The leading space keeps the clause apart from the InRange text before it.
            Return DbHelper.Query(Of PMI00200Common.PMI00200CommonDTO)(PMPackage.PACKAGES & PMPackage.InRange("P.CBUILDING_ID", "TOWER") &
                PMPackage.InRange("P.CFLOOR_ID", "FLOOR") & PMPackage.InRange("P.CLOBBY_ID", "LOBBY") & PMPackage.InRange("U.CUNIT_TYPE", "TYPE") &
                PMPackage.InRange("P.CPOSITION_ID", "POSITION") & PMPackage.InRange("P.CCATEGORY_ID", "CATEGORY") &
                " AND (@LFILTER_CUNIT_GROUP = 0 OR U.CUNIT_GROUP = @CUNIT_GROUP) AND (@LPACKED = 0 OR P.LPACKED = 1) ORDER BY P.CREFERENCE_NO", poParam)
        End Function

        Public Function GetGridDetailList(pcReferenceNo As String) As List(Of PMI00200Common.PMI00200CommonDTO)
            ' Returns the items of the one package pcReferenceNo.
            Return DbHelper.Query(Of PMI00200Common.PMI00200CommonDTO)(PMPackage.ITEMS, New With {.CREFERENCE_NO = pcReferenceNo})
        End Function

        ''' <summary>The packages picked up, by pick-up date.</summary>
        Public Function GetPackageOutReport(poParam As PMI00200DTO) As List(Of PMI00200Common.PMI00200CommonDTO)
            ' Only the tower range applies here; the floor, lobby, type, position, category, group
            ' and packed filters of the DTO are ignored. A package without a CPICKUP_DATE is left
            ' out, and the reference number orders packages picked up on the same date.
            Return DbHelper.Query(Of PMI00200Common.PMI00200CommonDTO)(PMPackage.PACKAGES & PMPackage.InRange("P.CBUILDING_ID", "TOWER") &
                " AND P.CPICKUP_DATE IS NOT NULL ORDER BY P.CPICKUP_DATE, P.CREFERENCE_NO", poParam)
        End Function

    End Class

End Namespace
