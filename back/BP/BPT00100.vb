Namespace BPT00100Back

    ''' <summary>The record of BPT00100; its members come with the program's own issue.</summary>
    Public Class BPT00100DTO
    End Class

End Namespace
