' Lets a user edit and keep directory connection settings, attribute mappings and up to four group
' mappings, each stored as a named value under one HKEY_CURRENT_USER key. Every value is written
' as UTF-8 bytes turned into Base64 and then passed through CommonStuff.Encrypt. Settings_Load
' undoes the same chain with Decrypt, FromBase64String and UTF-8 decoding to refill the controls.
' When the username, password and path are all present, Load binds each group combo to a fresh
' list from GetAllADGroups. btnSave_Click writes the edited values back and restarts the
' application, while chkNoGroupMapping_CheckedChanged writes its flag at once and removes any
' stored group mappings when it is checked.
Imports System.Text
Imports System.DirectoryServices

''' <summary>
''' The attribute combos show readable labels while the registry holds directory attribute names, so
''' the Select Case tables in btnSave_Click and the lookups in Settings_Load must stay exact
''' inverses of each other.
''' </summary>
Public Class Settings

    ''' <summary>
    ''' Saves each value that has something in it through the same encode chain that Settings_Load
    ''' expects. A blank text box writes nothing, so the value already in the registry stays, and
    ''' clearing a field here never removes it.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim valEntityID As String = txtEntityID.Text
        Dim valEntityKey As String = txtEntityKey.Text
        Dim valUsername As String = txtUsername.Text
        Dim valPassword As String = txtPassword.Text
        Dim valLDAPPath As String = txtLDAPPath.Text
        Dim valDefaultRole As String = DefaultRole.SelectedItem.ToString
        Dim valSendEmail As String = SendEmail.SelectedItem.ToString
        Dim valUA_Fullname As String = cmbFullName.SelectedItem.ToString
        Dim valUA_Email As String = cmbEmail.SelectedItem.ToString
        Dim valUA_Phone As String = cmbPhone.SelectedItem.ToString
        Dim valUA_UserNo As String = cmbUserNo.SelectedItem.ToString
        ' UL1 to UL4 hold group names as GetAllADGroups lists them, with CN= already removed, or
        ' the placeholder when no group is chosen.
        Dim valUL1 As String = cmbUL1.SelectedItem.ToString
        Dim valUL2 As String = cmbUL2.SelectedItem.ToString
        Dim valUL3 As String = cmbUL3.SelectedItem.ToString
        Dim valUL4 As String = cmbUL4.SelectedItem.ToString


        If Not valEntityID = "" Then
            ' The stored form is Encrypt applied to Base64 of the UTF-8 bytes. For example, the
            ' text CN becomes bytes 0x43 0x4E, then the Base64 string Q04=, which is what Encrypt
            ' receives. Load reverses the steps in the opposite order, so a change to one side
            ' needs the same change on the other.
            Dim EntityID As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valEntityID)))
            My.Settings.EntityID = txtEntityID.Text
            ' Registry.SetValue creates the subkey when it does not yet exist, so the first save
            ' for a new user needs no setup; Load treats a missing value as unset.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityID", EntityID)
            CommonStuff.WriteToLogger("The Entity ID has now been set", Color.Green)
        End If
        If Not valEntityKey = "" Then
            Dim EntityKey As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valEntityKey)))
            My.Settings.EntityKey = EntityKey
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityKey", EntityKey)
            CommonStuff.WriteToLogger("The Entity Key has now been set", Color.Green)
        End If
        If Not valUsername = "" Then
            Dim username As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUsername)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Username", username)
            CommonStuff.WriteToLogger("The LDAP Username has now been set", Color.Green)
        End If
        If Not valPassword = "" Then
            Dim password As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valPassword)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Password", password)
            CommonStuff.WriteToLogger("The LDAP Password has now been set", Color.Green)
        End If
        If Not valLDAPPath = "" Then
            Dim ldapPath As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valLDAPPath)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Path", ldapPath)
            CommonStuff.WriteToLogger("The LDAP Path has now been set", Color.Green)
        End If
        ' This check only skips an empty selection. A combo still showing a placeholder item is
        ' not empty, so that text is stored like any other choice, and Load selects it back
        ' unchanged.
        If Not valDefaultRole = "" Then
            Dim roleValue As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valDefaultRole)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "DefaultRole", roleValue)
            CommonStuff.WriteToLogger("The Default Role has now been set", Color.Green)
        End If
        If Not valSendEmail = "" Then
            Dim sendEmailValue As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valSendEmail)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "SendEmail", sendEmailValue)
            CommonStuff.WriteToLogger("The Send Welcome Email setting has now been set", Color.Green)
        End If
        If Not valUA_Fullname = "" Then
            ' Maps the shown label to the attribute name that is stored, so that Common Name is
            ' saved as CN. A label with no Case, the attribute placeholder included, falls through
            ' and is stored as shown. Load reverses only the known names, so such text comes back
            ' unchanged.
            Select Case valUA_Fullname
                Case "Display Name"
                    valUA_Fullname = "displayName"
                Case "Common Name"
                    valUA_Fullname = "CN"
            End Select
            Dim ua_Fullname As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUA_Fullname)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-FullName", ua_Fullname)
            CommonStuff.WriteToLogger("The Full Name user attribute mapping has now been set", Color.Green)
        End If
        If Not valUA_Email = "" Then
            Select Case valUA_Email
                Case "E-mail Address"
                    valUA_Email = "mail"
                Case "E-mail Address (Proxy)"
                    valUA_Email = "proxyAddresses"
            End Select
            Dim ua_Email As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUA_Email)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Email", ua_Email)
            CommonStuff.WriteToLogger("The Email user attribute mapping has now been set", Color.Green)
        End If
        If Not valUA_Phone = "" Then
            ' Eight labels map to eight attribute names. Each must have its inverse in the Select
            ' Case in Settings_Load, or a saved phone attribute comes back as a raw attribute name
            ' rather than its label.
            Select Case valUA_Phone
                Case "Telephone Number"
                    valUA_Phone = "telephoneNumber"
                Case "Telephone Number (Other)"
                    valUA_Phone = "otherTelephone"
                Case "Home"
                    valUA_Phone = "homePhone"
                Case "Home (Other)"
                    valUA_Phone = "otherHomePhone"
                Case "Mobile"
                    valUA_Phone = "mobile"
                Case "Mobile (Other)"
                    valUA_Phone = "otherMobile"
                Case "IP Phone"
                    valUA_Phone = "ipPhone"
                Case "IP Phone (Other)"
                    valUA_Phone = "otherIpPhone"
            End Select
            Dim ua_Phone As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUA_Phone)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Phone", ua_Phone)
            CommonStuff.WriteToLogger("The Phone user attribute mapping has now been set", Color.Green)
        End If
        If Not valUA_UserNo = "" Then
            Select Case valUA_UserNo
                Case "Employee Number"
                    valUA_UserNo = "employeeNumber"
                Case "Employee ID"
                    valUA_UserNo = "employeeID"
            End Select
            Dim ua_UserNo As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUA_UserNo)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-UserNo", ua_UserNo)
            CommonStuff.WriteToLogger("The User Number user attribute mapping has now been set", Color.Green)
        End If
        ' Group combos use the placeholder, not an empty string, as their empty value. Any other
        ' selection is saved. Choosing the placeholder deletes a stored mapping, so unlike the
        ' text fields a group can be cleared from here.
        If Not valUL1 = "-- Select Group --" Then
            Dim group1 As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUL1)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group", group1)
            CommonStuff.WriteToLogger("The UL1 Group mapping has now been set", Color.Green)
        ElseIf valUL1 = "-- Select Group --" And CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group") = True Then
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
            key.DeleteValue("UL1Group")
        End If
        If Not valUL2 = "-- Select Group --" Then
            Dim group2 As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUL2)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group", group2)
            CommonStuff.WriteToLogger("The UL2 Group mapping has now been set", Color.Green)
        ElseIf valUL2 = "-- Select Group --" And CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group") = True Then
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
            key.DeleteValue("UL2Group")
        End If
        If Not valUL3 = "-- Select Group --" Then
            Dim group3 As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUL3)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group", group3)
            CommonStuff.WriteToLogger("The UL3 Group mapping has now been set", Color.Green)
        ElseIf valUL3 = "-- Select Group --" And CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group") = True Then
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
            key.DeleteValue("UL3Group")
        End If
        If Not valUL4 = "-- Select Group --" Then
            Dim group4 As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes(valUL4)))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group", group4)
            CommonStuff.WriteToLogger("The UL4 Group mapping has now been set", Color.Green)
        ElseIf valUL4 = "-- Select Group --" And CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group") = True Then
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
            key.DeleteValue("UL4Group")
        End If

        ' Restart ends this instance and starts a new one, so the next load of this form reads
        ' back what was just written. An exception in an earlier step leaves the handler before
        ' this line and keeps the values already written.
        Application.Restart()

    End Sub

    ''' <summary>
    ''' Refills every control from the registry. A missing value gives an empty text box or the
    ''' combo's placeholder. A present value is decoded in the reverse order of btnSave_Click. The
    ''' group combos are handled after the credentials because their lists are queried with the text
    ''' boxes just filled.
    ''' </summary>
    Private Sub Settings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' GetValue returns the given default, Nothing, both when the key is absent and when the
        ' value is absent, which is how an unset value is found. A present value is then read a
        ' second time for decoding.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityID", Nothing) Is Nothing Then
            txtEntityID.Text = ""
        Else
            ' If the output of Decrypt is not valid Base64, FromBase64String throws a
            ' FormatException, and nothing in this handler catches it.
            Dim EntityID As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityID", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(EntityID)
            txtEntityID.Text = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityKey", Nothing) Is Nothing Then
            txtEntityKey.Text = ""
        Else
            Dim EntityKey As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "EntityKey", Nothing))))
            Dim keyData As String = Encoding.UTF8.GetString(EntityKey)
            txtEntityKey.Text = keyData
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Username", Nothing) Is Nothing Then
            txtUsername.Text = ""
        Else
            Dim username As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Username", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(username)
            txtUsername.Text = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Password", Nothing) Is Nothing Then
            txtPassword.Text = ""
        Else
            Dim password As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Password", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(password)
            txtPassword.Text = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Path", Nothing) Is Nothing Then
            txtLDAPPath.Text = ""
        Else
            Dim ldapPath As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "Path", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(ldapPath)
            txtLDAPPath.Text = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "DefaultRole", Nothing) Is Nothing Then
            DefaultRole.SelectedItem = "-- Select a Role --"
        Else
            Dim roleBytes As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "DefaultRole", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(roleBytes)
            DefaultRole.SelectedItem = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "SendEmail", Nothing) Is Nothing Then
            SendEmail.SelectedItem = "-- Select Option --"
        Else
            Dim sendEmailBytes As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "SendEmail", Nothing))))
            Dim Data As String = Encoding.UTF8.GetString(sendEmailBytes)
            SendEmail.SelectedItem = Data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-FullName", Nothing) Is Nothing Then
            cmbFullName.SelectedItem = "-- Select Attribute --"
        Else
            Dim fullname As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-FullName", Nothing))))
            Dim data As String = Encoding.UTF8.GetString(fullname)
            ' Reverses the Save mapping: a known attribute name becomes its label, and any other
            ' text is selected as stored.
            If data = "displayName" Then
                data = "Display Name"
            ElseIf data = "CN" Then
                data = "Common Name"
            End If
            cmbFullName.SelectedItem = data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Email", Nothing) Is Nothing Then
            cmbEmail.SelectedItem = "-- Select Attribute --"
        Else
            Dim email As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Email", Nothing))))
            Dim data As String = Encoding.UTF8.GetString(email)
            If data = "mail" Then
                data = "E-mail Address"
            ElseIf data = "proxyAddresses" Then
                data = "E-mail Address (Proxy)"
            End If
            cmbEmail.SelectedItem = data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Phone", Nothing) Is Nothing Then
            cmbPhone.SelectedItem = "-- Select Attribute --"
        Else
            Dim phone As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-Phone", Nothing))))
            Dim data As String = Encoding.UTF8.GetString(phone)
            ' Each attribute name here must match a Case in btnSave_Click. For example,
            ' otherMobile is shown as Mobile (Other), which Save turns back into otherMobile.
            Select Case data
                Case "telephoneNumber"
                    data = "Telephone Number"
                Case "otherTelephone"
                    data = "Telephone Number (Other)"
                Case "homePhone"
                    data = "Home"
                Case "otherHomePhone"
                    data = "Home (Other)"
                Case "mobile"
                    data = "Mobile"
                Case "otherMobile"
                    data = "Mobile (Other)"
                Case "ipPhone"
                    data = "IP Phone"
                Case "otherIpPhone"
                    data = "IP Phone (Other)"
            End Select
            cmbPhone.SelectedItem = data
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-UserNo", Nothing) Is Nothing Then
            cmbUserNo.SelectedItem = "-- Select Attribute --"
        Else
            Dim userNo As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UserAttribute-UserNo", Nothing))))
            Dim data As String = Encoding.UTF8.GetString(userNo)
            If data = "employeeNumber" Then
                data = "Employee Number"
            ElseIf data = "employeeID" Then
                data = "Employee ID"
            End If
            cmbUserNo.SelectedItem = data
        End If
        ' With no credentials and no path the directory cannot be queried, so each group combo is
        ' limited to the placeholder and disabled. When only some of the three fields are filled,
        ' neither branch queries the directory. The combos then keep their designer list holding
        ' just the placeholder, to which a stored group is added.
        If txtUsername.Text = "" And txtPassword.Text = "" And txtLDAPPath.Text = "" Then
            cmbUL1.Items.Add("-- Select Group --")
            cmbUL1.SelectedItem = "-- Select Group --"
            cmbUL2.Items.Add("-- Select Group --")
            cmbUL2.SelectedItem = "-- Select Group --"
            cmbUL3.Items.Add("-- Select Group --")
            cmbUL3.SelectedItem = "-- Select Group --"
            cmbUL4.Items.Add("-- Select Group --")
            cmbUL4.SelectedItem = "-- Select Group --"
            cmbUL1.Enabled = False
            cmbUL2.Enabled = False
            cmbUL3.Enabled = False
            cmbUL4.Enabled = False
        Else
            ' Calling GetAllADGroups once per combo gives each combo its own list object. Combos
            ' bound to one shared list would share a currency manager and move their selections
            ' together. The cost is one directory search per bound combo, up to four per load.
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group", Nothing) Is Nothing Then
                ' AndAlso requires all three fields. With only one or two filled, no query runs
                ' and the combo keeps its designer items.
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    ' On failure GetAllADGroups returns Nothing, which leaves DataSource unset and
                    ' the combo on its designer list. The placeholder selected next is index 0 of
                    ' a bound list.
                    cmbUL1.DataSource = GetAllADGroups()
                End If
                cmbUL1.SelectedItem = "-- Select Group --"
            Else
                ' The stored group is decoded before binding, but it is selected only after the
                ' list is in place.
                Dim group1 As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group", Nothing))))
                Dim data1 As String = Encoding.UTF8.GetString(group1)
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL1.DataSource = GetAllADGroups()
                End If
                ' The stored group is selected only after DataSource is set. Assigning DataSource
                ' replaces the items and resets any selection made before it. With no list from the
                ' directory the stored group is added to the designer list, so Save keeps it.
                If cmbUL1.DataSource Is Nothing Then cmbUL1.Items.Add(data1)
                cmbUL1.SelectedItem = data1
            End If
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group", Nothing) Is Nothing Then
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL2.DataSource = GetAllADGroups()
                End If
                cmbUL2.SelectedItem = "-- Select Group --"
            Else
                Dim group2 As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group", Nothing))))
                Dim data2 As String = Encoding.UTF8.GetString(group2)
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL2.DataSource = GetAllADGroups()
                End If
                If cmbUL2.DataSource Is Nothing Then cmbUL2.Items.Add(data2)
                cmbUL2.SelectedItem = data2
            End If
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group", Nothing) Is Nothing Then
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL3.DataSource = GetAllADGroups()
                End If
                cmbUL3.SelectedItem = "-- Select Group --"
            Else
                Dim group3 As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group", Nothing))))
                Dim data3 As String = Encoding.UTF8.GetString(group3)
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL3.DataSource = GetAllADGroups()
                End If
                If cmbUL3.DataSource Is Nothing Then cmbUL3.Items.Add(data3)
                cmbUL3.SelectedItem = data3
            End If
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group", Nothing) Is Nothing Then
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL4.DataSource = GetAllADGroups()
                End If
                cmbUL4.SelectedItem = "-- Select Group --"
            Else
                Dim group4 As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group", Nothing))))
                Dim data4 As String = Encoding.UTF8.GetString(group4)
                If Not txtUsername.Text = "" AndAlso Not txtPassword.Text = "" AndAlso Not txtLDAPPath.Text = "" Then
                    cmbUL4.DataSource = GetAllADGroups()
                End If
                If cmbUL4.DataSource Is Nothing Then cmbUL4.Items.Add(data4)
                cmbUL4.SelectedItem = data4
            End If
        End If
        ' The flag is read after the group combos are filled, so it decides their final enabled
        ' state. A value of 1 disables all four, and any other stored text enables them, even when
        ' the credentials block above had disabled them.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "No Group Mapping", Nothing) Is Nothing Then
            chkNoGroupMapping.Checked = False
        Else
            Dim noGrpMapping As Byte() = Convert.FromBase64String(CommonStuff.Decrypt(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "No Group Mapping", Nothing))))
            Dim data As String = Encoding.UTF8.GetString(noGrpMapping)
            ' Only the exact text 1 counts as set. Text 0, or anything else, is treated as
            ' unchecked.
            If data = "1" Then
                ' If the box was unchecked, this assignment raises
                ' chkNoGroupMapping_CheckedChanged. That handler writes the flag again and deletes
                ' the group values before the lines below run, and the checks below then find
                ' nothing left to delete.
                chkNoGroupMapping.Checked = True
                cmbUL1.Enabled = False
                cmbUL2.Enabled = False
                cmbUL3.Enabled = False
                cmbUL4.Enabled = False
                ' Whenever the flag is 1, group mappings are removed from the registry, so after
                ' this load no stored group exists alongside a set flag.
                If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group") = True Then
                    Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                    key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                    key.DeleteValue("UL1Group")
                End If
                If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group") = True Then
                    Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                    key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                    key.DeleteValue("UL2Group")
                End If
                If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group") = True Then
                    Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                    key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                    key.DeleteValue("UL3Group")
                End If
                If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group") = True Then
                    Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                    key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                    key.DeleteValue("UL4Group")
                End If
            Else
                ' Setting Checked to False raises CheckedChanged only if the box was checked, and
                ' in that case the handler rewrites the flag as 0.
                chkNoGroupMapping.Checked = False
                cmbUL1.Enabled = True
                cmbUL2.Enabled = True
                cmbUL3.Enabled = True
                cmbUL4.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists group names for the mapping combos. It binds with the current text box values rather
    ''' than the stored ones, so unsaved edits are used. The first entry is always the placeholder.
    ''' Any exception, such as a bad path or a failed bind, is logged and makes it return Nothing
    ''' instead of a list.
    ''' </summary>
    Public Function GetAllADGroups() As List(Of String)
        Try
            ' The live text boxes are read, so during Settings_Load this must run only after they
            ' have been filled from the registry.
            Dim valUsername As String = txtUsername.Text
            Dim valPassword As String = txtPassword.Text
            Dim valLDAPPath As String = txtLDAPPath.Text
            ' Constructing a DirectoryEntry does not contact the server; the bind happens at
            ' FindAll below. A bad path or bad credentials therefore surface there and end up in
            ' the Catch.
            Dim adRoot As New DirectoryEntry(valLDAPPath, valUsername, valPassword)
            Dim ds As New DirectorySearcher(adRoot)
            Dim groupList As New List(Of String)
            ' The AND with a single term matches the same objects as the bare objectClass=Group
            ' term.
            ds.Filter = "(&(objectClass=Group))"
            ' DirectorySearcher searches the whole subtree under the path by default, so nested
            ' containers are included.
            Dim groupCollection As SearchResultCollection = ds.FindAll
            ' The placeholder is added before any group so that it sits at index 0. That entry is
            ' what a freshly bound combo shows, and it is what btnSave_Click treats as no mapping.
            groupList.Add("-- Select Group --")
            If groupCollection.Count <> 0 Then
                For Each ent As SearchResult In groupCollection
                    Dim adGroup As DirectoryEntry = ent.GetDirectoryEntry()
                    ' Name is the relative name, such as CN=Sales Team, and Replace leaves Sales
                    ' Team. Replace drops every occurrence of CN= in the text, not only the
                    ' prefix.
                    groupList.Add(adGroup.Name.Replace("CN=", ""))
                Next
            End If
            Return groupList
        Catch ex As Exception
            CommonStuff.WriteToLogger("ERROR: " & ex.Message, Color.Red)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes effect at once: the flag is written to the registry without waiting for Save. When
    ''' checked, it deletes all four group values and disables the combos. Unchecking only rewrites
    ''' the flag as 0 and re-enables the combos, and deleted mappings must be chosen and saved
    ''' again.
    ''' </summary>
    Private Sub chkNoGroupMapping_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoGroupMapping.CheckedChanged

        If chkNoGroupMapping.Checked = True Then
            ' The flag goes through the same encode chain as every other value, so Settings_Load
            ' reads it with the shared decode steps and compares the result to the text 1.
            Dim noGrpMapping As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes("1")))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "No Group Mapping", noGrpMapping)
            CommonStuff.WriteToLogger("The No Group Mapping setting has now been set to [1]", Color.Green)
            cmbUL1.Enabled = False
            cmbUL2.Enabled = False
            cmbUL3.Enabled = False
            cmbUL4.Enabled = False
            ' Each value is deleted only if present, since DeleteValue with a name alone throws
            ' when that name is missing.
            If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL1Group") = True Then
                Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                key.DeleteValue("UL1Group")
            End If
            If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL2Group") = True Then
                Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                key.DeleteValue("UL2Group")
            End If
            If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL3Group") = True Then
                Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                key.DeleteValue("UL3Group")
            End If
            If CommonStuff.RegistryValueExists(My.Computer.Registry.CurrentUser, "Software\Punch Technologies, Inc.\LDAP Sync Tool", "UL4Group") = True Then
                Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
                key = key.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True)
                key.DeleteValue("UL4Group")
            End If
        Else
            Dim noGrpMapping As String = CommonStuff.Encrypt(Convert.ToBase64String(Encoding.UTF8.GetBytes("0")))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool", "No Group Mapping", noGrpMapping)
            CommonStuff.WriteToLogger("The No Group Mapping setting has now been set to [0]", Color.Green)
            cmbUL1.Enabled = True
            cmbUL2.Enabled = True
            cmbUL3.Enabled = True
            cmbUL4.Enabled = True
        End If
        ' My.Settings.Save persists the application settings. The registry writes above are
        ' already stored by SetValue and do not depend on this call.
        My.Settings.Save()

    End Sub

End Class
