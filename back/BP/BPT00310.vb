Imports IXVEVIKBack

Namespace BPT00310Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00310StreamDTO
        Inherits EFormRowDTO
    End Class

    ''' <summary>A row of the working list.</summary>
    Public Class BPT00310CommonDTO
        Inherits EFormWorkDTO
    End Class

End Namespace

Namespace BPT00310Back

    ''' <summary>An e-form of BPT00310 (table EFORM).</summary>
    Public Class BPT00310DTO
        Inherits EFormDTO
    End Class

    ''' <summary>The e-forms of transaction code BPT00310.</summary>
    Public Class BPT00310CLS
        Inherits EFormCLS(Of BPT00310DTO, BPT00310Common.ComboBoxDTO, BPT00310Common.BPT00310StreamDTO, BPT00310Common.BPT00310CommonDTO)

        Public Sub New()
            MyBase.New("BPT00310")
        End Sub

    End Class

End Namespace
