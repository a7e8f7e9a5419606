Imports System.IO

Public Class FrameworkTests

    <Fact>
    Public Sub LicenceChecksAreRefused()
        Dim loClient = Client(Of IR_LicenseActivationService)("R_LicenseActivationService")
        ' Both licence operations fault with a refusal, whatever the DTO holds.
        Assert.Contains("refused", Fault(Sub() loClient.Svc_R_CheckActivation(New R_LicenseActivationDTO)))
        Assert.Contains("refused", Fault(Sub() loClient.Svc_R_CheckLicense(New R_LicenseActivationDTO)))
    End Sub

    <Fact>
    Public Sub MailMergeListsTemplatesAndReturnsOne()
        ' Two template files of arbitrary bytes in the mail-merge folder.
        File.WriteAllBytes(Path.Combine(MailMergeFolder(), "Letter.docx"), {1, 2, 3})
        File.WriteAllBytes(Path.Combine(MailMergeFolder(), "Notice.docx"), {4, 5})
        Dim loClient = Client(Of IR_MailMergeService)("R_MailMergeService")

        Dim loList = loClient.Svc_R_LoadMailMergeTemplateList(New R_MailMergePar)
        ' Both names are listed, Letter.docx before Notice.docx.
        Assert.Equal({"Letter.docx", "Notice.docx"}, loList.Select(Function(p) p.CTEMPLATE_NAME))
        ' The named template comes back as its exact bytes.
        Assert.Equal(New Byte() {4, 5}, loClient.R_LoadMailMergeDoc(New R_MailMergePar With {.CTEMPLATE_NAME = "Notice.docx"}))
    End Sub

End Class
