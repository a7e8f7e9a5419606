' Stand-in for the outside framework's mail merge: the templates are the files of the folder the MailMergeFolder setting names.
Imports R_Common

Namespace R_Common

    <ServiceContract()>
    Public Interface IR_MailMergeService

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function Svc_R_LoadMailMergeTemplateList(poMailMergePar As R_MailMergePar) As List(Of R_MailMergePar)

        <OperationContract()>
        <FaultContract(GetType(R_ServiceExceptions))>
        Function R_LoadMailMergeDoc(poMailMergePar As R_MailMergePar) As Byte()

    End Interface

    Public Class R_MailMergePar
        Public Property CTEMPLATE_NAME As String
    End Class

End Namespace

Namespace R_BackEnd

    Public Class R_MailMergeBack

        ''' <summary>The template folder; the start sets it from the MailMergeFolder setting.</summary>
        Public Shared Property TemplateFolder As String

        Public Function R_LoadMailMergeTemplateList(poMailMergePar As R_MailMergePar) As List(Of R_MailMergePar)
            Return Directory.GetFiles(TemplateFolder).OrderBy(Function(f) f) _
                .Select(Function(f) New R_MailMergePar With {.CTEMPLATE_NAME = Path.GetFileName(f)}).ToList()
        End Function

        Public Function R_LoadMailMergeDoc(poMailMergePar As R_MailMergePar) As Byte()
            Return File.ReadAllBytes(Path.Combine(TemplateFolder, Path.GetFileName(poMailMergePar.CTEMPLATE_NAME)))
        End Function

    End Class

End Namespace
