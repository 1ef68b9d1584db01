Imports System.Diagnostics
Imports System.Reflection

<Collection("UI")>
Public Class StartTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub StartLoadsTheStoredSettingsAndLogsThem()
        Store("Username", "cn=admin,dc=example,dc=com")
        Store("Path", "LDAP://127.0.0.1:3899/dc=example,dc=com")
        Store("EntityID", "1001")
        Store("EntityKey", "key")
        Store("UL2Group", "Sales")
        Run(Sub() Forms.Main.Show())
        Assert.Equal("LDAP://127.0.0.1:3899/dc=example,dc=com", [Get](Function() Forms.Main.txtLDAPPath.Text))
        Assert.Equal("1001", [Get](Function() QuavaVan.My.MySettings.Default.EntityID))
        Assert.Contains("UL2/AD Group reconciliation set to : Sales", Log)
        Assert.Equal("", [Get](Function() Forms.Main.txtErr.Text))
        Assert.False([Get](Function() Forms.Main.DataGridView1.Visible))
    End Sub

    <Fact>
    Public Sub StartWithNothingStoredReportsEachMissingSetting()
        Run(Sub() Forms.Main.Show())
        Assert.Contains("The LDAP path is not set", Log)
        Assert.Contains("The EntityKey is not set", Log)
        Assert.Contains("Entity ID or the Entity Key is not set", [Get](Function() Forms.Main.txtErr.Text))
        Assert.Equal("UL5", [Get](Function() QuavaVan.My.MySettings.Default.DefaultRole))
    End Sub

    <Fact>
    Public Sub MenusOpenTheActivityLoggerAndHelp()
        Run(Sub()
                Forms.Main.Show()
                Forms.Main.ToolStripMenuItem1.PerformClick()
                Forms.Main.HelpToolStripMenuItem.PerformClick()
            End Sub)
        Assert.True([Get](Function() Forms.ActivityLogger.Visible))
        Assert.True([Get](Function() Forms.Help.Visible))
    End Sub

    <Fact>
    Public Sub HotkeyMessagesOpenTheActivityLoggerAndSettings()
        Dim wndProc As MethodInfo = GetType(Main).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        For Each id As Integer In {100, 101}
            Run(Sub()
                    Forms.Main.Show()
                    wndProc.Invoke(Forms.Main, {Message.Create(Forms.Main.Handle, &H312, New IntPtr(id), IntPtr.Zero)})
                End Sub)
        Next
        Assert.True([Get](Function() Forms.ActivityLogger.Visible))
        Assert.True([Get](Function() Forms.Settings.Visible))
        Assert.Contains("Hotkey triggered, displaying the Settings page", Log)
    End Sub

    <Fact>
    Public Sub QuitStopsTheCountdownAndClosesTheProgram()
        Dim program As Main = [Get](Function() Forms.Main)
        Run(Sub()
                program.Show()
                program.Timer1.Start()
                program.QuitToolStripMenuItem.PerformClick()
            End Sub)
        Assert.True(UiThread.Join(10000), "the message loop did not end")
        Assert.True(program.IsDisposed)
        Assert.False(program.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub TheActivityLoggerSwitchShowsTheLoggerAtStart()
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "QuavaVan.exe /activitylogger") With {.UseShellExecute = False})
        Try
            Dim deadline As Date = Date.Now.AddSeconds(30)
            Do Until Windows().Contains("""ActivityLogger""")
                Assert.True(Date.Now < deadline, "no ActivityLogger window: " & Windows())
                Threading.Thread.Sleep(200)
            Loop
            Assert.Contains("""GarmeLix LDAP Sync Tool""", Windows())
        Finally
            program.Kill()
        End Try
    End Sub

    ' The titles of the X display's windows, as xwininfo lists them.
    Private Function Windows() As String
        Dim xwininfo As Process = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return xwininfo.StandardOutput.ReadToEnd()
    End Function

End Class
