Imports IXVEVIKBack

Namespace BFM00200Common

    ''' <summary>A row of the icon list.</summary>
    Public Class BFM00200CommonDTO
        ''' <summary>
        ''' Has the same icon columns as BFM00200DTO, without user and language. getIconList fills
        ''' it for every icon, base64 images included.
        ''' </summary>
        Public Property CICON_CODE As String
        Public Property CICON_NAME As String
        Public Property CICON_IMAGE As String
    End Class

End Namespace

Namespace BFM00200Back

    ''' <summary>A facility icon: CICON_IMAGE is its picture (base64 text).</summary>
    Public Class BFM00200DTO
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
        Public Property CICON_CODE As String
        Public Property CICON_NAME As String
        Public Property CICON_IMAGE As String
    End Class

    Public Class BFM00200CLS

        Private Const SELECT_RECORD As String = "SELECT CICON_CODE, CICON_NAME, CICON_IMAGE FROM BF_ICON WHERE CICON_CODE = @CICON_CODE"

        ''' <summary>Whether a facility uses the icon.</summary>
        Public Function getIconExist(pcIconCode As String) As Boolean
            ' Checks BF_FACILITY across all properties, because BF_ICON has no property key.
            ' R_Delete does not call this check itself.
            Return Scalar(Of Boolean)("SELECT EXISTS (SELECT 1 FROM BF_FACILITY WHERE CICON_CODE = @CICON_CODE) AS VALUE", New With {.CICON_CODE = pcIconCode})
        End Function

        Public Sub R_Delete(poEntity As BFM00200DTO)
            ' Removes the icon by code alone, even if facilities still carry that CICON_CODE;
            ' getIconExist is the check that tells whether any do.
            DbHelper.Execute("DELETE FROM BF_ICON WHERE CICON_CODE = @CICON_CODE", poEntity)
        End Sub

        Public Function R_GetRecord(poEntity As BFM00200DTO) As BFM00200DTO
            Return DbHelper.GetRecord(Of BFM00200DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As BFM00200DTO, poCRUDMode As eCRUDMode) As BFM00200DTO
            ' The UPDATE changes only the name and the image; CICON_CODE stays the key and is
            ' never rewritten.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO BF_ICON (CICON_CODE, CICON_NAME, CICON_IMAGE) VALUES (@CICON_CODE, @CICON_NAME, @CICON_IMAGE)",
                "UPDATE BF_ICON SET CICON_NAME = @CICON_NAME, CICON_IMAGE = @CICON_IMAGE WHERE CICON_CODE = @CICON_CODE")
        End Function

        Public Function getIconList(poEntity As BFM00200DTO) As List(Of BFM00200Common.BFM00200CommonDTO)
            ' Returns every icon in code order, each with its full base64 image. The statement
            ' names no parameter from poEntity.
            Return DbHelper.Query(Of BFM00200Common.BFM00200CommonDTO)("SELECT CICON_CODE, CICON_NAME, CICON_IMAGE FROM BF_ICON ORDER BY CICON_CODE", poEntity)
        End Function

    End Class

End Namespace
