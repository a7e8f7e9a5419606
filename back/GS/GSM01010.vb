' Reads one company's document-numbering setup: getDataGridTransNum uses a grid row only as its
' filter, binding its CCOMPANY_ID as @CCOMPANY_ID, and returns that company's TRANS_CODE rows
' ordered by transaction code.
Imports IXVEVIKBack

Namespace GSM01000Back

    ''' <summary>A row of the numbering grid: a transaction, its prefix, digits and last number given.</summary>
    Public Class GSM01010DocNumGridDTO
        Public Property CCOMPANY_ID As String
        Public Property CTRANS_CODE As String
        Public Property CTRANS_NAME As String
        Public Property CPREFIX As String
        ''' <summary>
        ''' A NULL column leaves the default 0; a stored number beyond the Integer range makes
        ''' Convert.ChangeType throw OverflowException.
        ''' </summary>
        Public Property NDIGITS As Integer
        Public Property NLAST_NO As Integer
    End Class

    Public Class GSM01010Cls

        Public Function getDataGridTransNum(poEntity As GSM01010DocNumGridDTO) As List(Of GSM01010DocNumGridDTO)
            Return DbHelper.Query(Of GSM01010DocNumGridDTO)(
                "SELECT CCOMPANY_ID, CTRANS_CODE, CTRANS_NAME, CPREFIX, NDIGITS, NLAST_NO FROM TRANS_CODE " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CTRANS_CODE", poEntity)
        End Function

    End Class

End Namespace
