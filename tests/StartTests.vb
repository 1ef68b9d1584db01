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
        ' Only UL2 is mapped, so the log is expected to name Sales for UL2.
        Store("UL2Group", "Sales")
        Run(Sub() Forms.Main.Show())
        Assert.Equal("LDAP://127.0.0.1:3899/dc=example,dc=com", [Get](Function() Forms.Main.txtLDAPPath.Text))
        Assert.Equal("1001", [Get](Function() QuavaVan.My.MySettings.Default.EntityID))
        Assert.Contains("UL2/AD Group reconciliation set to : Sales", Log)
        ' The Entity ID and key are both stored, so no error is shown.
        Assert.Equal("", [Get](Function() Forms.Main.txtErr.Text))
        ' The grid stays hidden until a search is made.
        Assert.False([Get](Function() Forms.Main.DataGridView1.Visible))
    End Sub

    <Fact>
    Public Sub StartWithNothingStoredReportsEachMissingSetting()
        ' After Reset, without any Store, the start must report each missing value.
        Run(Sub() Forms.Main.Show())
        Assert.Contains("The LDAP path is not set", Log)
        Assert.Contains("The EntityKey is not set", Log)
        ' This is the text CheckEntityStatus puts in txtErr when the ID or key is empty.
        Assert.Contains("Entity ID or the Entity Key is not set", [Get](Function() Forms.Main.txtErr.Text))
        ' With no role stored, the default role is UL5.
        Assert.Equal("UL5", [Get](Function() QuavaVan.My.MySettings.Default.DefaultRole))
    End Sub

    <Fact>
    Public Sub MenusOpenTheActivityLoggerAndHelp()
        Run(Sub()
                Forms.Main.Show()
                Forms.Main.ActivityLoggerToolStripMenuItem.PerformClick()
                Forms.Main.HelpToolStripMenuItem.PerformClick()
            End Sub)
        Assert.True([Get](Function() Forms.ActivityLogger.Visible))
        Assert.True([Get](Function() Forms.Help.Visible))
    End Sub

    <Fact>
    Public Sub HotkeyMessagesOpenTheActivityLoggerAndSettings()
        Dim wndProc As MethodInfo = GetType(Main).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Hotkey ids 100 and 101 together must open both the logger and Settings.
        For Each id As Integer In {100, 101}
            Run(Sub()
                    Forms.Main.Show()
                    ' &H312 is the Windows WM_HOTKEY message, with the hotkey id in its wParam.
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
                ' The timer is started first, so the test can show that Quit stops it.
                program.Timer1.Start()
                program.QuitToolStripMenuItem.PerformClick()
            End Sub)
        ' Quit disposes the form and stops the timer.
        Assert.True(program.IsDisposed)
        Assert.False(program.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub TheActivityLoggerSwitchShowsTheLoggerAtStart()
        ' The program's own build, so that it keeps its user settings apart from the tests' copy.
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "QuavaVan.exe /activitylogger") With {
            .UseShellExecute = False, .WorkingDirectory = "../../../../src/bin/Debug/net48"})
        Try
            ' The program gets 30 seconds to show its main window.
            Dim deadline As Date = Date.Now.AddSeconds(30)
            ' The main window shows once Main_Load has ended.
            Do Until Shown("GarmeLix LDAP Sync Tool")
                Assert.True(Date.Now < deadline, "no main window")
                Threading.Thread.Sleep(200)
            Loop
            ' The logger must already be shown when the main window appears.
            Assert.True(Shown("ActivityLogger"))
        Finally
            ' Killing the program in Finally keeps it from outliving a failed assertion.
            program.Kill()
        End Try
    End Sub

    ' Whether a window with that title is shown on the X display.
    Private Function Shown(title As String) As Boolean
        ' The title goes between ^ and $ so that only a window with exactly that name matches; any
        ' visible match prints its window id.
        Dim xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ""^" & title & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return xdotool.StandardOutput.ReadToEnd().Trim() <> ""
    End Function

End Class
