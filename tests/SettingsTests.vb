Imports Microsoft.Win32

<Collection("UI")>
Public Class SettingsTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub SaveStoresTheFieldsEncryptedAndTheRestartedProgramUsesThem()
        Store("UL3Group", "Old")
        Dim restart As Exception = Nothing
        Run(Sub()
                Forms.Settings.Show()
                With Forms.Settings
                    .txtEntityID.Text = "1001"
                    .txtEntityKey.Text = "key"
                    .txtLDAPPath.Text = "LDAP://127.0.0.1:3899/dc=example,dc=com"
                    .DefaultRole.SelectedItem = "UL3"
                    .SendEmail.SelectedItem = "Yes"
                    .cmbFullName.SelectedItem = "Common Name"
                    .cmbEmail.SelectedItem = "E-mail Address"
                    .cmbPhone.SelectedItem = "Mobile"
                    .cmbUserNo.SelectedItem = "Employee Number"
                End With
                restart = Record.Exception(Sub() Forms.Settings.btnSave.PerformClick())
            End Sub)
        ' Application.Restart is reached; outside the program's own process Mono refuses it.
        Assert.IsType(Of NotSupportedException)(restart)
        Assert.DoesNotContain("127.0.0.1", Registry.GetValue(KeyPath, "Path", "").ToString())
        Assert.False(CommonStuff.RegistryValueExists(Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool\", "UL3Group"))

        CloseForms()
        Run(Sub() Forms.Main.Show())
        Assert.Equal("LDAP://127.0.0.1:3899/dc=example,dc=com", [Get](Function() Forms.Main.txtLDAPPath.Text))
        Assert.Contains("The AD User Name attribute set  to CN", Log)
        Assert.Contains("The AD User Phone Number attribute set to mobile", Log)
        Assert.Contains("The LDAP username is not set", Log)
        Assert.Equal("UL3", QuavaVan.My.MySettings.Default.DefaultRole)
        Assert.Equal("Yes", QuavaVan.My.MySettings.Default.SendEmail)
        Run(Sub() Forms.Settings.Show())
        Assert.Equal("Common Name", [Get](Function() Forms.Settings.cmbFullName.SelectedItem))
        Assert.Equal("key", [Get](Function() Forms.Settings.txtEntityKey.Text))
    End Sub

    <Fact>
    Public Sub EncryptedValuesDecryptToTheTextAndNothingDecryptsToEmpty()
        Dim secret As String = "pässwörd=1/2+3"
        Assert.DoesNotContain("1/2+3", CommonStuff.Encrypt(secret))
        Assert.Equal(secret, CommonStuff.Decrypt(CommonStuff.Encrypt(secret)))
        Assert.Equal("", CommonStuff.Decrypt(Nothing))
    End Sub

End Class
