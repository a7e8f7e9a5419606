' Provides mail merge template lookup and document loading. Both methods pass the R_MailMergePar
' to a new R_MailMergeBack and return its answer: a template list or a byte array. Exceptions are
' gathered and rethrown as service exceptions after the Try.
#Region "Imports"
Imports R_Common
#End Region

Public Class R_MailMergeService
    Implements R_Common.IR_MailMergeService

    Public Function Svc_R_LoadMailMergeTemplateList(poMailMergePar As R_Common.R_MailMergePar) As List(Of R_Common.R_MailMergePar) Implements R_Common.IR_MailMergeService.Svc_R_LoadMailMergeTemplateList
        Dim loEx As New R_Exception
        Dim loResult As List(Of R_Common.R_MailMergePar) = Nothing
        Dim loMailMerge As R_BackEnd.R_MailMergeBack

        Try
            loMailMerge = New R_BackEnd.R_MailMergeBack()
            loResult = loMailMerge.R_LoadMailMergeTemplateList(poMailMergePar)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' The document comes back as one byte array in a single reply, not as chunks. A Nothing from
    ''' the back end is returned as Nothing.
    ''' </summary>
    Public Function R_LoadMailMergeDoc(poMailMergePar As R_Common.R_MailMergePar) As Byte() Implements R_Common.IR_MailMergeService.R_LoadMailMergeDoc
        Dim loEx As New R_Exception
        Dim loDocument As Byte() = Nothing
        Dim loMailMerge As R_BackEnd.R_MailMergeBack

        Try
            loMailMerge = New R_BackEnd.R_MailMergeBack()
            loDocument = loMailMerge.R_LoadMailMergeDoc(poMailMergePar)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loDocument
    End Function

End Class
