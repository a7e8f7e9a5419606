Imports IXVEVIKBack

Namespace BPT00100Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00100StreamDTO
        Inherits EFormRowDTO
    End Class

    ''' <summary>A row of the working list.</summary>
    Public Class BPT00100CommonDTO
        Inherits EFormWorkDTO
    End Class

End Namespace

Namespace BPT00100Back

    ''' <summary>An e-form of BPT00100 (table EFORM).</summary>
    Public Class BPT00100DTO
        Inherits EFormDTO
    End Class

    ''' <summary>The e-forms of transaction code BPT00100.</summary>
    Public Class BPT00100CLS
        Inherits EFormCLS(Of BPT00100DTO, BPT00100Common.ComboBoxDTO, BPT00100Common.BPT00100StreamDTO, BPT00100Common.BPT00100CommonDTO)

        Public Sub New()
            MyBase.New("BPT00100")
        End Sub

    End Class

End Namespace
