Imports MyProfileBack

Public Class MyProfileTests

    <Fact>
    Public Sub ProfileIsAddedReadEditedAndDeletedAndItsPictureRead()
        Dim loClient = Client(Of IMyProfileService)("MyProfileService")
        ' The profile carries a three-byte image, so the picture read below has known content.
        Dim loProfile = New MyProfileDTO With {.CUSER_ID = "MYP1", .CUSER_NAME = "Ann", .OIMAGE = {1, 2, 3}}

        loClient.Svc_R_Save(loProfile, eCRUDMode.AddMode)
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(loProfile, eCRUDMode.AddMode)))
        loProfile.CEMAIL = "ann@example.org"
        Assert.Equal("ann@example.org", loClient.Svc_R_Save(loProfile, eCRUDMode.EditMode).CEMAIL)
        Assert.Equal("Ann", loClient.Svc_R_GetRecord(loProfile).CUSER_NAME)
        ' GetImage looks the profile up by user ID alone and returns the stored bytes. After the
        ' delete, the same call faults with "not found".
        Assert.Equal(New Byte() {1, 2, 3}, loClient.GetImage("MYP1").OIMAGE)
        loClient.Svc_R_Delete(loProfile)
        Assert.Contains("not found", Fault(Sub() loClient.GetImage("MYP1")))
    End Sub

End Class
