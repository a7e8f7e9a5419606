Imports IXVEVIKBack

Namespace BPT00400Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00400StreamDTO
        Inherits EFormRowDTO
    End Class

End Namespace

Namespace BPT00400Back

    ''' <summary>An overtime request (table EFORM): COVERTIME_CODE is its overtime type (OVERTIME_TYPE).</summary>
    Public Class BPT00400DTO
        Inherits EFormDTO
        Public Property COVERTIME_CODE As String
    End Class

    ''' <summary>The e-forms of transaction code BPT00400.</summary>
    Public Class BPT00400CLS
        Inherits EFormCLS(Of BPT00400DTO, BPT00400Common.ComboBoxDTO, BPT00400Common.BPT00400StreamDTO, EFormWorkDTO)

        Public Sub New()
            MyBase.New("BPT00400", "COVERTIME_CODE")
        End Sub

        ''' <summary>The overtime types of the companies user CUSER_ID belongs to.</summary>
        Public Function getComboOvertimeList(poEntity As BPT00400DTO) As List(Of BPT00400Common.ComboBoxDTO)
            Return DbHelper.Query(Of BPT00400Common.ComboBoxDTO)(
                "SELECT DISTINCT O.COVERTIME_CODE AS CCODE, O.COVERTIME_NAME AS CNAME FROM OVERTIME_TYPE O JOIN USERS U ON U.CCOMPANY_ID = O.CCOMPANY_ID " &
                "WHERE U.CUSER_ID = @CUSER_ID ORDER BY O.COVERTIME_CODE", poEntity)
        End Function

    End Class

End Namespace
