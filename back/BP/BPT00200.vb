Imports IXVEVIKBack

Namespace BPT00200Common

    Public Class ComboBoxDTO
        Inherits EFormComboDTO
    End Class

    ''' <summary>A row of the transaction list or of the tenant list.</summary>
    Public Class BPT00200StreamDTO
        Inherits EFormRowDTO
    End Class

    ''' <summary>A row of the working list.</summary>
    Public Class BPT00200CommonDTO
        Inherits EFormWorkDTO
    End Class

End Namespace

Namespace BPT00200Back

    ''' <summary>An e-form of BPT00200 (table EFORM).</summary>
    Public Class BPT00200DTO
        Inherits EFormDTO
    End Class

    ''' <summary>The e-forms of transaction code BPT00200.</summary>
    Public Class BPT00200CLS
        Inherits EFormCLS(Of BPT00200DTO, BPT00200Common.ComboBoxDTO, BPT00200Common.BPT00200StreamDTO, BPT00200Common.BPT00200CommonDTO)

        Public Sub New()
            MyBase.New("BPT00200")
        End Sub

    End Class

End Namespace
