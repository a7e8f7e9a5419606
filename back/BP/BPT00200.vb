Namespace BPT00200Back

    ''' <summary>The record of BPT00200; its members come with the program's own issue.</summary>
    Public Class BPT00200DTO
    End Class

End Namespace
