Imports IXVEVIKBack

Namespace BPM00100Common

    ''' <summary>A row of the property list, of a property's users, of the user and language pick-lists, or the answer of
    ''' the activity check (LNEED_APPROVAL).</summary>
    Public Class BPM00100StreamDTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CSTATUS As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property CACTION As String
        Public Property LNEED_APPROVAL As Boolean
    End Class

End Namespace

Namespace BPM00100Back

    ''' <summary>One property (table PROPERTY); CUSER_ID, LNEW, LACTIVE, LINACTIVE and CLANG_ID are list filters.</summary>
    Public Class BPM00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CSTATUS As String
        Public Property CUSER_ID As String
        Public Property LNEW As Boolean
        Public Property LACTIVE As Boolean
        Public Property LINACTIVE As Boolean
        Public Property CLANG_ID As String
    End Class

    ''' <summary>One user of a property (table USER_PROPERTY); CACTION is the activity an approval-log entry records.</summary>
    Public Class BPM00101DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property CACTION As String
    End Class

    Public Class BPM00100CLS

        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME, CSTATUS FROM PROPERTY WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID"

        Public Function R_GetRecord(poEntity As BPM00100DTO) As BPM00100DTO
            Return DbHelper.GetRecord(Of BPM00100DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>A new property starts NEW; its status changes only through ActiveInactive.</summary>
        Public Function R_Save(poEntity As BPM00100DTO, poCRUDMode As eCRUDMode) As BPM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CPROPERTY_NAME)",
                "UPDATE PROPERTY SET CPROPERTY_NAME = @CPROPERTY_NAME WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID")
        End Function

        Public Sub R_Delete(poEntity As BPM00100DTO)
            DbHelper.Execute("DELETE FROM PROPERTY WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID", poEntity)
        End Sub

        ''' <summary>Sets the status to pcAction (ACTIVE or INACTIVE); refused when the property already has it.</summary>
        Public Sub ActiveInactive(poEntity As BPM00100DTO, pcAction As String)
            If DbHelper.Execute("UPDATE PROPERTY SET CSTATUS = @CACTION WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID " &
                                "AND @CACTION IN ('ACTIVE', 'INACTIVE') AND CSTATUS <> @CACTION",
                                New With {poEntity.CCOMPANY_ID, poEntity.CPROPERTY_ID, .CACTION = pcAction}) = 0 Then
                Throw New Exception($"The property cannot be made {pcAction}: it is missing or already so.")
            End If
        End Sub

        ''' <summary>The properties the user sees, all or the one of CPROPERTY_ID, in the statuses whose flags are set.</summary>
        Public Function GET_PROPERTY_LIST(poEntity As BPM00100DTO) As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)(
                "SELECT P.CCOMPANY_ID, P.CPROPERTY_ID, P.CPROPERTY_NAME, P.CSTATUS FROM PROPERTY P JOIN USER_PROPERTY U " &
                "ON U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID AND U.CUSER_ID = @CUSER_ID " &
                "WHERE (IFNULL(@CPROPERTY_ID, '') = '' OR P.CPROPERTY_ID = @CPROPERTY_ID) AND ((@LNEW AND P.CSTATUS = 'NEW') " &
                "OR (@LACTIVE AND P.CSTATUS = 'ACTIVE') OR (@LINACTIVE AND P.CSTATUS = 'INACTIVE')) ORDER BY P.CPROPERTY_ID", poEntity)
        End Function

        ''' <summary>The languages (table LANGUAGE); each has one name, so CLANG_ID, the caller's language, selects nothing.</summary>
        Public Function GetCmbLanguage(poEntity As BPM00100DTO) As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)("SELECT CLANG_ID AS CCODE, CLANG_NAME AS CNAME FROM LANGUAGE ORDER BY CLANG_ID", Nothing)
        End Function

        ''' <summary>One row: whether the activity needs approval in the company (it has an active approval entry).</summary>
        Public Function Check_RSP_ACTIVITY_VALIDITY(pcCompanyId As String, pcActivityCode As String) As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)(
                "SELECT @CCOMPANY_ID AS CCOMPANY_ID, @CACTION AS CACTION, EXISTS (SELECT 1 FROM ACTIVITY_APPROVAL " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CAPPROVAL_CODE = @CACTION AND LACTIVE = 1) AS LNEED_APPROVAL",
                New With {.CCOMPANY_ID = pcCompanyId, .CACTION = pcActivityCode})
        End Function

    End Class

    Public Class BPM00100UserAssignmentCLS

        Private Const SELECT_USER As String =
            "SELECT CCOMPANY_ID, CPROPERTY_ID, CUSER_ID, CUSER_NAME FROM USER_PROPERTY LEFT JOIN USERS USING (CCOMPANY_ID, CUSER_ID) "
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CUSER_ID = @CUSER_ID"

        Public Function R_GetRecord(poEntity As BPM00101DTO) As BPM00101DTO
            Return DbHelper.GetRecord(Of BPM00101DTO)(SELECT_USER & BY_KEY, poEntity)
        End Function

        ''' <summary>An assignment has no column beside its keys: editing one only checks that it exists.</summary>
        Public Function R_Save(poEntity As BPM00101DTO, poCRUDMode As eCRUDMode) As BPM00101DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_USER & BY_KEY,
                "INSERT INTO USER_PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CUSER_ID)",
                "UPDATE USER_PROPERTY SET CUSER_ID = CUSER_ID " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00101DTO)
            DbHelper.Execute("DELETE FROM USER_PROPERTY " & BY_KEY, poEntity)
        End Sub

        ''' <summary>Logs that the user did the activity CACTION on the property.</summary>
        Public Sub activityApprovalLog(poEntity As BPM00101DTO)
            DbHelper.Execute("INSERT INTO ACTIVITY_APPROVAL_LOG (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID, CACTION) " &
                             "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CUSER_ID, @CACTION)", poEntity)
        End Sub

        Public Function GetList_BPM_PROPERTY_USER(pcPropertyId As String) As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)(
                SELECT_USER & "WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CUSER_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The users of the property's company not assigned to it yet.</summary>
        Public Function GetCmbUser(pcPropertyId As String) As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)(
                "SELECT U.CCOMPANY_ID, U.CUSER_ID, U.CUSER_NAME FROM USERS U JOIN PROPERTY P ON P.CCOMPANY_ID = U.CCOMPANY_ID " &
                "WHERE P.CPROPERTY_ID = @CPROPERTY_ID AND NOT EXISTS (SELECT 1 FROM USER_PROPERTY UP WHERE UP.CCOMPANY_ID = U.CCOMPANY_ID " &
                "AND UP.CPROPERTY_ID = P.CPROPERTY_ID AND UP.CUSER_ID = U.CUSER_ID) ORDER BY U.CUSER_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function GetAllUserforLinQ() As List(Of BPM00100Common.BPM00100StreamDTO)
            Return DbHelper.Query(Of BPM00100Common.BPM00100StreamDTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS ORDER BY CCOMPANY_ID, CUSER_ID", Nothing)
        End Function

    End Class

End Namespace
