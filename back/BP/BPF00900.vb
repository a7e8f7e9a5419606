Namespace BPF00900Back

    ''' <summary>The record of BPF00900; its members come with the program's own issue.</summary>
    Public Class BPF00900DTO
    End Class

End Namespace
