Imports System.Reflection

' Against the directory stand-in (stubs/ldap): Alice (no group), Bob (Admins and Sales) and Carol
' (Sales) are persons with mail; Dan has no mail and the printer is no person.
<Collection("UI")>
Public Class DirectoryTests

    Private Const Path As String = "LDAP://127.0.0.1:3899/dc=example,dc=com"
    Private Const Admin As String = "cn=admin,dc=example,dc=com"

    ''' <summary>
    ''' Every test here starts from Reset and this same account, path, entity and default role; the
    ''' tests that need other values change them before they show a form.
    ''' </summary>
    Public Sub New()
        Reset()
        Store("Username", Admin)
        Store("Password", "secret")
        Store("Path", Path)
        Store("EntityID", "1001")
        Store("EntityKey", "key")
        Store("DefaultRole", "UL5")
        Program = [Get](Function() Forms.Main)
    End Sub

    Private ReadOnly Program As Main

    Private Function Grid() As String()
        Return [Get](Function() Program.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow) _
            .Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray())
    End Function

    ''' <summary>
    ''' Returns only once Start Sync is visible, and the tests that call it read the grid after
    ''' that.
    ''' </summary>
    Private Sub Search()
        Run(Sub()
                Program.Show()
                Program.btnSearch.PerformClick()
            End Sub)
        WaitFor(Function() Program.btnStartSync.Visible)
    End Sub

    <Fact>
    Public Sub SearchFillsTheGridSortedWithTheMappedRoles()
        ' UL2 and UL4 have no group; the default role is left on its placeholder, so UL5 applies.
        Store("UL1Group", "Admins")
        ' Bob is in both Admins and Sales, and the expected rows give him UL1, so the UL1 mapping
        ' must win over UL3.
        Store("UL3Group", "Sales")
        Store("DefaultRole", "-- Select a Role --")
        ' Dan, who has no mail, and the printer, which is no person, are expected to be left out,
        ' and the rows to come sorted by account name.
        Search()
        Assert.Equal({"UL5|E001|abrown|Alice Brown|alice@example.com|10000000000",
                      "UL1| |bstone|Bob Stone|bob@example.com|555-0102",
                      "UL3|E003|cyoung|Carol Young|carol@example.com|555-0101"}, Grid())
        ' With all three users read, the label must reach 100%.
        Assert.Equal("100%", [Get](Function() Program.pg1perc.Text))
        ' The 20001st user keeps the bar full.
        Run(Sub() GetType(Main).GetMethod("bgWorker_ProgressChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Program, {Nothing, New ComponentModel.ProgressChangedEventArgs(1, 20001)}))
        ' The handler is private, so it is reached by reflection with a made-up count of 20001
        ' rather than a search that big; the bar must then hold 20000.
        Assert.Equal(20000, [Get](Function() Program.ProgressBar1.Value))
    End Sub

    <Fact>
    Public Sub StopCancelsTheSearchAndClearsTheGrid()
        ' Search and Stop are clicked inside one Run, so the stop is made before the grid can be
        ' filled.
        Run(Sub()
                Program.Show()
                Program.btnSearch.PerformClick()
                Program.btnStopSearch.PerformClick()
            End Sub)
        WaitFor(Function() Not Program.bgWorker.IsBusy)
        ' Stopping leaves no rows behind and brings the Search button back.
        Assert.Empty(Grid())
        Assert.True([Get](Function() Program.btnSearch.Visible))
    End Sub

    <Fact>
    Public Sub SearchWithoutAPathReportsIt()
        ' DeleteValue throws when the value is missing, so this relies on the constructor having
        ' stored Path.
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Punch Technologies, Inc.\LDAP Sync Tool", True).DeleteValue("Path")
        Run(Sub()
                Program.Show()
                Program.btnSearch.PerformClick()
            End Sub)
        Assert.Equal("ERROR: The LDAP Path cannot be empty.", [Get](Function() Program.txtErr.Text))
        ' The empty path is caught before the background worker is started.
        Assert.False([Get](Function() Program.bgWorker.IsBusy))
    End Sub

    <Fact>
    Public Sub CheckGroupFindsOnlyTheGroupsMembers()
        ' Carol is in Sales only; an account that is not found gives False through the first
        ' search's empty result.
        Assert.True(CommonStuff.CheckGroup("Sales", "cyoung", Path, Admin, "secret"))
        Assert.False(CommonStuff.CheckGroup("Admins", "cyoung", Path, Admin, "secret"))
        Assert.False(CommonStuff.CheckGroup("Sales", "nobody", Path, Admin, "secret"))
    End Sub

    <Fact>
    Public Sub SettingsListsTheGroupsAndNoGroupMappingRemovesTheMappings()
        Store("UL1Group", "Sales")
        Run(Sub() Forms.Settings.Show())
        ' The combo lists its placeholder first, then the directory's groups in order.
        Assert.Equal({"-- Select Group --", "Admins", "Sales"}, [Get](Function() Forms.Settings.cmbUL2.Items.Cast(Of String).ToArray()))
        Assert.Equal("Sales", [Get](Function() Forms.Settings.cmbUL1.SelectedItem))
        Run(Sub() Forms.Settings.chkNoGroupMapping.Checked = True)
        ' The stored value is Base64 of the UTF-8 text, then encrypted, so it is read back by
        ' Decrypt and then decoded from Base64 to get "1".
        Assert.Equal("1", Text.Encoding.UTF8.GetString(Convert.FromBase64String(CommonStuff.Decrypt(Microsoft.Win32.Registry.GetValue(KeyPath, "No Group Mapping", Nothing)))))
        Assert.Null(Microsoft.Win32.Registry.GetValue(KeyPath, "UL1Group", Nothing))
        ' Turning on No Group Mapping both deletes the stored mappings and disables the group
        ' combos.
        Assert.False([Get](Function() Forms.Settings.cmbUL1.Enabled))
    End Sub

    <Fact>
    Public Sub SettingsKeepsTheStoredGroupWhenTheDirectoryCannotBeRead()
        Store("Password", "wrong")
        Store("UL1Group", "Sales")
        Dim restart As Exception = Nothing
        Run(Sub()
                Forms.Settings.Show()
                restart = Record.Exception(Sub() Forms.Settings.btnSave.PerformClick())
            End Sub)
        ' With the wrong password the groups cannot be read, and the failure is written to the
        ' log.
        Assert.Contains("ERROR: ", Log)
        Assert.IsType(Of NotSupportedException)(restart)
        ' The stored mapping is kept even though the combo could not list that group.
        Assert.Equal("Sales", Text.Encoding.UTF8.GetString(Convert.FromBase64String(CommonStuff.Decrypt(Microsoft.Win32.Registry.GetValue(KeyPath, "UL1Group", Nothing)))))
    End Sub

    <Fact>
    Public Sub SyncPostsEachRowThenTheSyncFlagAndStopSyncStopsIt()
        Search()
        ' Each pass clicks Start Sync, waits for the posting worker, then clicks again, which is
        ' what stops the sync.
        For Each pass As String In {"first", "second"}
            Run(Sub() Program.btnStartSync.PerformClick())
            WaitFor(Function() Not Program.bgWorker2.IsBusy)
            ' After the rows are posted the countdown timer runs until the next sync.
            Assert.True([Get](Function() Program.Timer1.Enabled))
            Run(Sub() Program.btnStartSync.PerformClick())
        Next
        ' The stand-in knew the users after the first pass.
        Assert.Contains("Carol Young: The User already exists", [Get](Function() Program.txtSyncStatus.Text))
        Assert.Matches("Sync by cn=admin,dc=example,dc=com: org 1001 holds \d+ users", Log)
        Assert.False([Get](Function() Program.Timer1.Enabled))
        ' Stopping the sync turns the timer off and makes the path editable again.
        Assert.True([Get](Function() Program.txtLDAPPath.Enabled))
    End Sub

    <Fact>
    Public Sub WhenTheCountdownEndsTheDirectoryIsReadAndPostedAgain()
        Search()
        Run(Sub() Program.btnStartSync.PerformClick())
        WaitFor(Function() Not Program.bgWorker2.IsBusy)
        ' The countdown field and the tick handler are private, so they are reached by reflection
        ' to end the countdown without waiting for it.
        Dim countDownFrom As FieldInfo = GetType(Main).GetField("CountDownFrom", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim tick As MethodInfo = GetType(Main).GetMethod("Timer1_Tick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Run(Sub()
                Program.Timer1.Stop()
                Program.txtSyncStatus.Text = ""
                countDownFrom.SetValue(Program, TimeSpan.Zero)
                ' With the countdown at zero, one tick starts the reload and repost.
                tick.Invoke(Program, {Nothing, EventArgs.Empty})
            End Sub)
        ' The timer is enabled again once the new pass is done.
        WaitFor(Function() Program.Timer1.Enabled)
        Assert.Contains("Alice Brown: The User already exists", [Get](Function() Program.txtSyncStatus.Text))
        Assert.Equal(3, Grid().Length)
        ' The countdown starts again from 24 hours.
        Assert.Equal(TimeSpan.FromHours(24), [Get](Function() countDownFrom.GetValue(Program)))
        ' A reload that fails posts nothing, not even the sync flag.
        Run(Sub()
                Program.Timer1.Stop()
                Program.txtSyncStatus.Text = ""
                ' Nothing listens on port 1, so the directory cannot be read.
                Program.txtLDAPPath.Text = "LDAP://127.0.0.1:1/dc=example,dc=com"
                countDownFrom.SetValue(Program, TimeSpan.Zero)
                tick.Invoke(Program, {Nothing, EventArgs.Empty})
            End Sub)
        WaitFor(Function() Not Program.bgWorker.IsBusy)
        ' The status stays empty: no user rows and no sync flag were posted.
        Assert.Equal("", [Get](Function() Program.txtSyncStatus.Text))
    End Sub

End Class
