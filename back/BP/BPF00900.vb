Imports IXVEVIKBack

Namespace BPF00900Back

    ''' <summary>
    ''' The checks of the property programs: a user CUSER_ID of company CCOMPANY_ID and of its property CPROPERTY_ID, and the
    ''' active date CACTIVE_DATE (yyyyMMdd).
    ''' </summary>
    Public Class BPF00900DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CUSER_ID As String
        Public Property CACTIVE_DATE As String
    End Class

    Public Class BPF00900CLS

        ''' <summary>A captain is a user of the property (USER_PROPERTY): 1 when CUSER_ID is one, else 0.</summary>
        Public Function captainValidate(poParam As BPF00900DTO) As Integer
            Return DbHelper.Query(Of BPF00900DTO)(
                "SELECT CUSER_ID FROM USER_PROPERTY WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CUSER_ID = @CUSER_ID", poParam).Count
        End Function

        ''' <summary>A valid user is a user of the company (USERS); an error otherwise.</summary>
        Public Sub userValidate(poParam As BPF00900DTO)
            If DbHelper.Query(Of BPF00900DTO)("SELECT CUSER_ID FROM USERS WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID", poParam).Count = 0 Then
                Throw New Exception($"User {poParam.CUSER_ID} is not a user of company {poParam.CCOMPANY_ID}.")
            End If
        End Sub

        ''' <summary>The DTO with CACTIVE_DATE: the system parameter ACTIVE_DATE when there is one, else today.</summary>
        Public Function RSP_GF_GET_ACTIVE_DATE(poParam As BPF00900DTO) As BPF00900DTO
            poParam.CACTIVE_DATE = DbHelper.Query(Of BPF00900DTO)("SELECT IFNULL((SELECT CVALUE FROM SYSTEM_PARAMETER WHERE CPARAMETER_ID = 'ACTIVE_DATE'), " &
                "strftime('%Y%m%d', 'now', 'localtime')) AS CACTIVE_DATE", poParam)(0).CACTIVE_DATE
            Return poParam
        End Function

    End Class

End Namespace
