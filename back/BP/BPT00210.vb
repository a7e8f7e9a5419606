Imports IXVEVIKBack

Namespace BPT00210Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00210StreamDTO
        Inherits EFormRowDTO
    End Class

    ''' <summary>A row of the working list.</summary>
    Public Class BPT00210CommonDTO
        Inherits EFormWorkDTO
    End Class

End Namespace

Namespace BPT00210Back

    ''' <summary>An e-form of BPT00210 (table EFORM).</summary>
    Public Class BPT00210DTO
        Inherits EFormDTO
    End Class

    ''' <summary>The e-forms of transaction code BPT00210.</summary>
    Public Class BPT00210CLS
        Inherits EFormCLS(Of BPT00210DTO, BPT00210Common.ComboBoxDTO, BPT00210Common.BPT00210StreamDTO, BPT00210Common.BPT00210CommonDTO)

        Public Sub New()
            MyBase.New("BPT00210")
        End Sub

    End Class

End Namespace
