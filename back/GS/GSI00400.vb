' Lists one company's e-mails for the e-mail inquiry: getEmailList binds @CCOMPANY_ID from the DTO
' through DbHelper.Query, which maps each EMAIL column onto the row property of the same name.
Imports IXVEVIKBack

Namespace GSI00400Common

    ''' <summary>A row of the e-mail inquiry.</summary>
    Public Class GSI00400StreamDTO
        Public Property CCOMPANY_ID As String
        Public Property CEMAIL_ID As String
        Public Property CSMTP_ID As String
        Public Property CEMAIL_TO As String
        Public Property CSUBJECT As String
        Public Property CSTATUS As String
    End Class

End Namespace

Namespace GSI00400Back

    Public Class GSI00400DTO
        ''' <summary>
        ''' When CCOMPANY_ID is Nothing it binds as NULL, and CCOMPANY_ID = NULL matches no row, so
        ''' the list comes back empty.
        ''' </summary>
        Public Property CCOMPANY_ID As String
    End Class

    Public Class GSI00400Cls

        Public Function getEmailList(poEntity As GSI00400DTO) As List(Of GSI00400Common.GSI00400StreamDTO)
            Return DbHelper.Query(Of GSI00400Common.GSI00400StreamDTO)(
                "SELECT CCOMPANY_ID, CEMAIL_ID, CSMTP_ID, CEMAIL_TO, CSUBJECT, CSTATUS FROM EMAIL WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CEMAIL_ID", poEntity)
        End Function

    End Class

End Namespace
