Imports IXVEVIKBack

Namespace GSM01000Back

    ''' <summary>One parameter CPARAM_ID of transaction CTRANS_CODE of company CCOMPANY_ID.</summary>
    Public Class GSM01030ParamDTO
        Public Property CCOMPANY_ID As String
        Public Property CTRANS_CODE As String
        Public Property CPARAM_ID As String
        Public Property CPARAM_NAME As String
        Public Property CVALUE As String
    End Class

    ''' <summary>A row of the company's transaction-parameter list.</summary>
    Public Class GSM01030CmbDTO
        Public Property CTRANS_CODE As String
        Public Property CTRANS_NAME As String
        Public Property CPARAM_ID As String
        Public Property CPARAM_NAME As String
        Public Property CVALUE As String
    End Class

    Public Class GSM01030Cls

        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CTRANS_CODE, CPARAM_ID, CPARAM_NAME, CVALUE FROM TRANS_PARAM "
        ''' <summary>
        ''' The three-part key is shared by the read, the update, the delete and SaveRecord's
        ''' duplicate check and re-read.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTRANS_CODE = @CTRANS_CODE AND CPARAM_ID = @CPARAM_ID"

        Public Function R_GetRecord(poEntity As GSM01030ParamDTO) As GSM01030ParamDTO
            Return DbHelper.GetRecord(Of GSM01030ParamDTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As GSM01030ParamDTO, poCRUDMode As eCRUDMode) As GSM01030ParamDTO
            ' A second AddMode save of the same company, transaction and parameter id throws
            ' "Record already exists.". The update changes only CPARAM_NAME and CVALUE, so an
            ' EditMode save whose key matches nothing throws "Record not found." rather than
            ' inserting.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO TRANS_PARAM (CCOMPANY_ID, CTRANS_CODE, CPARAM_ID, CPARAM_NAME, CVALUE) " &
                "VALUES (@CCOMPANY_ID, @CTRANS_CODE, @CPARAM_ID, @CPARAM_NAME, @CVALUE)",
                "UPDATE TRANS_PARAM SET CPARAM_NAME = @CPARAM_NAME, CVALUE = @CVALUE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As GSM01030ParamDTO)
            ' The affected-row count is dropped, so deleting a key that is not stored ends without
            ' an error.
            DbHelper.Execute("DELETE FROM TRANS_PARAM " & BY_KEY, poEntity)
        End Sub

        Public Function getTransParam(poEntity As GSM01030ParamDTO) As List(Of GSM01030CmbDTO)
            ' The LEFT JOIN keeps parameters whose transaction code has no TRANS_CODE row; their
            ' CTRANS_NAME stays Nothing. Rows are ordered by transaction and then parameter id.
            ' GSM01030CmbDTO has no company property, and no company column is selected for it.
            Return DbHelper.Query(Of GSM01030CmbDTO)(
                "SELECT P.CTRANS_CODE, T.CTRANS_NAME, P.CPARAM_ID, P.CPARAM_NAME, P.CVALUE FROM TRANS_PARAM P " &
                "LEFT JOIN TRANS_CODE T ON T.CCOMPANY_ID = P.CCOMPANY_ID AND T.CTRANS_CODE = P.CTRANS_CODE " &
                "WHERE P.CCOMPANY_ID = @CCOMPANY_ID ORDER BY P.CTRANS_CODE, P.CPARAM_ID", poEntity)
        End Function

    End Class

End Namespace
