Imports IXVEVIKBack

Namespace PMR00100Common

    ''' <summary>
    ''' TOWER_LIST renames the building id and name to CCODE and CNAME, so GetCmbTower's rows fill
    ''' these two properties.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A property (pick-list) or a tower's packages in one period (report).</summary>
    Public Class PMR00100CommonDTO
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CBUILDING_ID As String
        Public Property CBUILDING_NAME As String
        ''' <summary>
        ''' NRECEIVED, NPICKED_UP and NWAITING are filled only by getPackageSummaryReport; each is a
        ''' COUNT(*) subquery, so a tower with no matching package reads 0, not null.
        ''' </summary>
        Public Property NRECEIVED As Integer
        Public Property NPICKED_UP As Integer
        Public Property NWAITING As Integer
    End Class

End Namespace

Namespace PMR00100Back

    Public Class PMR00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_LOGIN As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' An empty or null tower bound leaves that side of the range open, through
        ''' PMPackage.InRange.
        ''' </summary>
        Public Property CFROM_TOWER As String
        Public Property CTO_TOWER As String
        ''' <summary>yyyyMM.</summary>
        Public Property CPERIOD As String
    End Class

    ''' <summary>Package summary: per tower, the packages received and picked up in the period, and those waiting at its end.</summary>
    Public Class PMR00100CLS

        Public Function GetCmbProperty(poParam As PMR00100DTO) As List(Of PMR00100Common.PMR00100CommonDTO)
            Return DbHelper.Query(Of PMR00100Common.PMR00100CommonDTO)(PMPackage.PROPERTY_LIST, poParam)
        End Function

        ''' <summary>
        ''' The tower list filters on the property alone, not on the company.
        ''' </summary>
        Public Function GetCmbTower(pcPropertyId As String) As List(Of PMR00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of PMR00100Common.ComboBoxDTO)(PMPackage.TOWER_LIST, New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function getPackageSummaryReport(poParam As PMR00100DTO) As List(Of PMR00100Common.PMR00100CommonDTO)
            ' Opens a count of the outer building B's packages; each use below appends its own
            ' period test and the closing parenthesis.
            Const TOWER_PACKAGES As String =
                "(SELECT COUNT(*) FROM PACKAGE P WHERE P.CCOMPANY_ID = B.CCOMPANY_ID AND P.CPROPERTY_ID = B.CPROPERTY_ID AND P.CBUILDING_ID = B.CBUILDING_ID AND "
            ' SUBSTR(..., 1, 6) cuts a yyyyMMdd date to yyyyMM, and equal-length digit text
            ' compares like numbers. A package received the month before @CPERIOD and picked up
            ' within it counts only in NPICKED_UP. One received within @CPERIOD and never picked
            ' up counts in NRECEIVED and NWAITING.
            Return DbHelper.Query(Of PMR00100Common.PMR00100CommonDTO)(
                "SELECT B.CPROPERTY_ID, B.CBUILDING_ID, B.CBUILDING_NAME, " &
                TOWER_PACKAGES & "SUBSTR(P.CRECEIVE_DATE, 1, 6) = @CPERIOD) AS NRECEIVED, " &
                TOWER_PACKAGES & "SUBSTR(P.CPICKUP_DATE, 1, 6) = @CPERIOD) AS NPICKED_UP, " &
                TOWER_PACKAGES & "SUBSTR(P.CRECEIVE_DATE, 1, 6) <= @CPERIOD AND (P.CPICKUP_DATE IS NULL OR SUBSTR(P.CPICKUP_DATE, 1, 6) > @CPERIOD)) AS NWAITING " &
                "FROM BUILDING B WHERE B.CCOMPANY_ID = @CCOMPANY_ID AND B.CPROPERTY_ID = @CPROPERTY_ID" & PMPackage.InRange("B.CBUILDING_ID", "TOWER") &
                " ORDER BY B.CBUILDING_ID", poParam)
        End Function

    End Class

End Namespace
