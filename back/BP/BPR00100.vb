Namespace BPR00100Back

    ''' <summary>The record of BPR00100; its members come with the program's own issue.</summary>
    Public Class BPR00100DTO
    End Class

End Namespace
