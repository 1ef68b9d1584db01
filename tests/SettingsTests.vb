Imports Microsoft.Win32

<Collection("UI")>
Public Class SettingsTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub SaveStoresTheFieldsEncryptedAndTheRestartedProgramUsesThem()
        ' Only the path is stored, so the group lists are not read from the directory.
        Store("Path", "LDAP://127.0.0.1:3899/dc=example,dc=com")
        ' Stored so that choosing the placeholder below can be seen to remove it.
        Store("UL3Group", "Old")
        Dim restart As Exception = Nothing
        Run(Sub()
                Forms.Settings.Show()
                With Forms.Settings
                    .txtEntityID.Text = "1001"
                    .txtEntityKey.Text = "s3cr3t-key"
                    .DefaultRole.SelectedItem = "UL3"
                    .SendEmail.SelectedItem = "Yes"
                    .cmbFullName.SelectedItem = "Common Name"
                    .cmbPhone.SelectedItem = "Telephone Number (Other)"
                    .cmbUserNo.SelectedItem = "Employee Number"
                    ' Choosing the placeholder is what removes the UL3 mapping on Save.
                    .cmbUL3.SelectedItem = "-- Select Group --"
                End With
                restart = Record.Exception(Sub() Forms.Settings.btnSave.PerformClick())
            End Sub)
        ' Application.Restart is reached; outside the program's own process Mono refuses it.
        Assert.IsType(Of NotSupportedException)(restart)
        ' The path is stored, but not in plain text.
        Assert.DoesNotContain("127.0.0.1", Registry.GetValue(KeyPath, "Path", "").ToString())
        Assert.DoesNotContain("s3cr3t", QuavaVan.My.MySettings.Default.EntityKey)
        ' The UL3Group value is gone from the key, not just emptied.
        Assert.False(CommonStuff.RegistryValueExists(Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool\", "UL3Group"))

        CloseForms()
        ' A new Main reads back what Save stored.
        Run(Sub() Forms.Main.Show())
        Assert.Equal("LDAP://127.0.0.1:3899/dc=example,dc=com", [Get](Function() Forms.Main.txtLDAPPath.Text))
        ' The double space is part of the expected log text, so it must stay to match.
        Assert.Contains("The AD User Name attribute set  to CN", Log)
        ' The email mapping was left on its placeholder, so the default attribute applies.
        Assert.Contains("The AD User Email attribute set to mail" & vbLf, Log)
        Assert.Contains("The AD User Phone Number attribute set to otherTelephone", Log)
        ' No username was stored, so the start reports it.
        Assert.Contains("The LDAP username is not set", Log)
        Assert.Equal("UL3", QuavaVan.My.MySettings.Default.DefaultRole)
        Assert.Equal("Yes", QuavaVan.My.MySettings.Default.SendEmail)
        ' The user settings file, saved by Main_Load, holds the key only encrypted.
        QuavaVan.My.MySettings.Default.Reload()
        Assert.DoesNotContain("s3cr3t", QuavaVan.My.MySettings.Default.EntityKey)
        ' The key is kept as Base64 of the UTF-8 text, encrypted, as with the registry values.
        Assert.Equal("s3cr3t-key", Text.Encoding.UTF8.GetString(Convert.FromBase64String(CommonStuff.Decrypt(QuavaVan.My.MySettings.Default.EntityKey))))
        Run(Sub() Forms.Settings.Show())
        Assert.Equal("Common Name", [Get](Function() Forms.Settings.cmbFullName.SelectedItem))
        Assert.Equal("Telephone Number (Other)", [Get](Function() Forms.Settings.cmbPhone.SelectedItem))
        ' The Settings form shows the key decrypted.
        Assert.Equal("s3cr3t-key", [Get](Function() Forms.Settings.txtEntityKey.Text))
    End Sub

    <Fact>
    Public Sub EncryptedValuesDecryptToTheTextAndNothingDecryptsToEmpty()
        ' Non-ASCII letters and the Base64 characters / + = test the UTF-8 round trip.
        Dim secret As String = "pässwörd=1/2+3"
        Assert.DoesNotContain("1/2+3", CommonStuff.Encrypt(secret))
        Assert.Equal(secret, CommonStuff.Decrypt(CommonStuff.Encrypt(secret)))
        ' Decrypt gives an empty string for Nothing rather than failing.
        Assert.Equal("", CommonStuff.Decrypt(Nothing))
    End Sub

End Class
