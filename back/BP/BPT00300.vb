Imports IXVEVIKBack

Namespace BPT00300Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00300StreamDTO
        Inherits EFormRowDTO
    End Class

    ''' <summary>A row of the working list.</summary>
    Public Class BPT00300CommonDTO
        Inherits EFormWorkDTO
    End Class

End Namespace

Namespace BPT00300Back

    ''' <summary>An e-form of BPT00300 (table EFORM).</summary>
    Public Class BPT00300DTO
        Inherits EFormDTO
    End Class

    ''' <summary>The e-forms of transaction code BPT00300.</summary>
    Public Class BPT00300CLS
        Inherits EFormCLS(Of BPT00300DTO, BPT00300Common.ComboBoxDTO, BPT00300Common.BPT00300StreamDTO, BPT00300Common.BPT00300CommonDTO)

        Public Sub New()
            MyBase.New("BPT00300")
        End Sub

    End Class

End Namespace
