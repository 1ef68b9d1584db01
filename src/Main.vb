Imports System.Text
Imports System.DirectoryServices

''' <summary>
''' Loads settings from the registry, reads directory users into the grid on bgWorker, posts each
''' row to the API on bgWorker2, and repeats on Timer1 while SyncState is 1.
''' </summary>
Public Class Main

    ''' <summary>
    ''' 0 when no sync is running, 1 while the countdown and posting cycle is active.
    ''' bgWorker_RunWorkerCompleted uses it to tell a timer-triggered reload from a manual search.
    ''' </summary>
    Public SyncState As Integer = 0
    Public GarmeLixRed As Color = Color.FromArgb(231, 47, 72)
    Public GarmeLixBlue As Color = Color.FromArgb(92, 184, 225)

    'AD attributes. These get saved to the registry as they are set and also read from AD
    Public UAFN As String       'User Attribute - Full Name
    Public UAEM As String       'User Attribute - Email
    Public UAPH As String       'User Attribute - Phone Number
    Public UAUN As String       'User Attribute - User Number

    'AD sync group names
    Public UGUL1 As String      'User Group - UL1
    Public UGUL2 As String      'User Group - UL2
    Public UGUL3 As String      'User Group - UL3
    Public UGUL4 As String      'User Group - UL4

    'Hotkey variables
    Public Const MOD_ALT As Integer = &H1
    Public Const MOD_SPACE As Integer = &H20
    ''' <summary>
    ''' The message Windows sends to this form's handle when a registered hotkey is pressed; MOD_ALT
    ''' is the RegisterHotKey flag for the Alt key.
    ''' </summary>
    Public Const WM_HOTKEY As Integer = &H312

    Private CountDown As Integer = 0
    Private TimeSelection As Long
    Private GroupTest As String     'The temp storage location for the world "No" or the UL group that if someone is found in will assign the group
    Private stpw As New Stopwatch()         'For the sync timer
    Private CountDownFrom As TimeSpan       'For the sync timer
    Private strRow() As String              'Stores the progress for the async directory search
    Private strRow2 As String               'Stores the progress for the async sync function
    ''' <summary>
    ''' Starts True so the first row does not wait.
    ''' </summary>
    Private blnReported As Boolean = True   'Blackbox for the async directory search
    Private blnReported2 As Boolean = True  'Blackbox for the async sync functions

    ''' <summary>
    ''' Holds the User32 hotkey imports; the private constructor keeps it from being created.
    ''' </summary>
    Friend NotInheritable Class NativeMethods
        Private Sub New()
        End Sub

        <System.Runtime.InteropServices.DllImport("User32.dll")>
        Public Shared Function RegisterHotKey(ByVal hwnd As IntPtr,
                                              ByVal id As Integer,
                                              ByVal fsModifiers As Integer,
                                              ByVal vk As Integer) As Integer
        End Function

        <System.Runtime.InteropServices.DllImport("User32.dll")>
        Public Shared Function UnregisterHotKey(ByVal hwnd As IntPtr,
                                                ByVal id As Integer) As Integer
        End Function

    End Class

    ''' <summary>
    ''' WParam carries the id given to RegisterHotKey in Main_Load; 100 and 101 must match those
    ''' registrations. Every message, hotkey or not, must still go on to MyBase.WndProc or the form
    ''' stops handling input.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        If m.Msg = WM_HOTKEY Then
            Dim id As IntPtr = m.WParam
            ' hotkey was pressed
            Select Case (id.ToString)
                Case "100"
                    ActivityLogger.Show()
                    WriteToLogger("Hotkey triggered, displaying the activity logger", Color.Brown)
                Case "101"
                    Settings.Show()
                    WriteToLogger("Hotkey triggered, displaying the Settings page", Color.Brown)
            End Select
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Check Internet connection to see if we can proceed:
        If HaveInternetConnection() = False Then
            MsgBox("This computer is not connected to the Internet." _
                    & vbNewLine & "Check the network connection and try again.")
            WriteToLogger(Now.ToString("F") & " - This computer is not connected to the Internet. " _
                    & "Check the network connection and try again.", GarmeLixRed)
            Me.Close()
            Exit Sub
        End If

        WriteToLogger("Starting up...", Color.Black)
        'Register hotkeys:
        'Register the global hotkeys ALT+A (for opening the log window) 
        'and ALT+S (For opening the settings window):
        NativeMethods.RegisterHotKey(Me.Handle, 100, MOD_ALT, Keys.A)
        ' These ids are matched as strings in WndProc; changing one here needs the same change
        ' there.
        NativeMethods.RegisterHotKey(Me.Handle, 101, MOD_ALT, Keys.S)
        WriteToLogger("Hotkeys registered", Color.Black)

        'Check for command line switches:
        Dim arguments As String() = Environment.GetCommandLineArgs()
        ' Index 0 is the program path, so more than one entry means at least one switch. The
        ' switch must match exactly, including case.
        If arguments.Count > 1 Then
            For Each arg In arguments
                If arg = "/activitylogger" Then
                    WriteToLogger("Client started with the command line switch to show the activity logger", Color.Black)
                    ActivityLogger.Show()
                End If
            Next
        End If

        'Load the registry keys:
        'Username
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "Username", Nothing) Is Nothing Then
            txtUsername.Text = ""
            WriteToLogger("The LDAP username is not set", GarmeLixRed)
        Else
            ' Every stored setting is decoded in this order: Decrypt, then Base64, then UTF-8.
            ' Whatever writes these values must do the reverse: UTF-8 bytes, Base64, then encrypt.
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "Username", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            ' This runs before txtUsername is filled, so ChangeAgent takes the box's earlier text;
            ' btnSearch_Click copies the username in if ChangeAgent is still empty.
            My.Settings.ChangeAgent = txtUsername.Text
            txtUsername.Text = originalString
        End If

        'Password
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "Password", Nothing) Is Nothing Then
            txtPassword.Text = ""
            WriteToLogger("The LDAP password is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "Password", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            txtPassword.Text = originalString
        End If

        'LDAP Path
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "Path", Nothing) Is Nothing Then
            txtLDAPPath.Text = ""
            WriteToLogger("The LDAP path is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "Path", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            txtLDAPPath.Text = originalString
        End If

        'Entity ID
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "EntityID", Nothing) Is Nothing Then
            WriteToLogger("The EntityID is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "EntityID", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            My.Settings.EntityID = originalString
        End If

        'Entity Key
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "EntityKey", Nothing) Is Nothing Then
            WriteToLogger("The EntityKey is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "EntityKey", Nothing))
            ' Kept in the encrypted form, as in the registry, since My.Settings.Save writes it to a file.
            My.Settings.EntityKey = Encrypt(returnValue)
        End If

        'Default Role
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "DefaultRole", Nothing) Is Nothing Then
            My.Settings.DefaultRole = "UL5"
            WriteToLogger("The DefaultRole is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "DefaultRole", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            ' "-- Select a Role --" is placeholder text and counts as not set, so the UL5 default
            ' applies.
            If originalString = "-- Select a Role --" Then
                My.Settings.DefaultRole = "UL5"
            Else
                My.Settings.DefaultRole = originalString
            End If
        End If

        'Send Email
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "SendEmail", Nothing) Is Nothing Then
            My.Settings.SendEmail = "No"
            WriteToLogger("The SendEmail setting is not set", GarmeLixRed)
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "SendEmail", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            ' The placeholder "-- Select Option --" counts as not set and maps to "No".
            If originalString = "-- Select Option --" Then
                My.Settings.SendEmail = "No"
            Else
                My.Settings.SendEmail = originalString
            End If
        End If

        'Get the AD attributes:
        'UserAttribute-FullName:
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "UserAttribute-FullName", Nothing) Is Nothing Then
            ' When no attribute name is stored, or the placeholder is, the standard AD attribute is
            ' used. These names go straight into the search filter, the sort and the property
            ' lookups in GrabADData.
            UAFN = "displayName"
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UserAttribute-FullName", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            If originalString = "-- Select Attribute --" Then originalString = "displayName"
            UAFN = originalString
        End If
        WriteToLogger("The AD User Name attribute set  to " & UAFN, GarmeLixBlue)

        'UserAttribute-Email:
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "UserAttribute-Email", Nothing) Is Nothing Then
            UAEM = "mail"
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UserAttribute-Email", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            If originalString = "-- Select Attribute --" Then originalString = "mail"
            UAEM = originalString
        End If
        WriteToLogger("The AD User Email attribute set to " & UAEM, GarmeLixBlue)

        'UserAttribute-Phone:
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "UserAttribute-Phone", Nothing) Is Nothing Then
            UAPH = "telephoneNumber"
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UserAttribute-Phone", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            If originalString = "-- Select Attribute --" Then originalString = "telephoneNumber"
            UAPH = originalString
        End If
        WriteToLogger("The AD User Phone Number attribute set to " & UAPH, GarmeLixBlue)

        'UserAttribute-UserNo:
        If My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "UserAttribute-UserNo", Nothing) Is Nothing Then
            UAUN = "employeeID"
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UserAttribute-UserNo", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            If originalString = "-- Select Attribute --" Then originalString = "employeeID"
            UAUN = originalString
        End If
        WriteToLogger("The AD User ID attribute set to " & UAUN, GarmeLixBlue)

        'Get the security group names:
        UGUL1 = String.Empty
        UGUL2 = String.Empty
        UGUL3 = String.Empty
        UGUL4 = String.Empty
        If My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UL1Group", Nothing) IsNot Nothing Then
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                                        "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                                        "UL1Group", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            UGUL1 = originalString
            WriteToLogger("UL1/AD Group reconciliation set to : " & UGUL1, GarmeLixBlue)
        End If
        If My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UL2Group", Nothing) IsNot Nothing Then
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                                        "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                                        "UL2Group", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            UGUL2 = originalString
            WriteToLogger("UL2/AD Group reconciliation set to : " & UGUL2, GarmeLixBlue)
        End If
        If My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UL3Group", Nothing) IsNot Nothing Then
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                                        "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                                        "UL3Group", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            UGUL3 = originalString
            WriteToLogger("UL3/AD Group reconciliation set to : " & UGUL3, GarmeLixBlue)
        End If
        If My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "UL4Group", Nothing) IsNot Nothing Then
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                                        "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                                        "UL4Group", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            UGUL4 = originalString
            WriteToLogger("UL4/AD Group reconciliation set to : " & UGUL4, GarmeLixBlue)
        End If

        ' Persists the EntityID, EntityKey, DefaultRole, SendEmail and ChangeAgent values set
        ' above.
        My.Settings.Save()
        CheckEntityStatus()

        'Hide the progress bars and actions buttons:
        pb2perc.Visible = False
        pg1perc.Visible = False
        btnStopSearch.Visible = False
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        btnExportToExcel.Visible = False
        DataGridView1.Visible = False
        btnStartSync.Visible = False
        txtSyncStatus.Visible = False
        cmbSyncInt.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        Label6.Visible = False
        lblCountdown.Visible = False

        'Setup the asyn search worker
        bgWorker.WorkerSupportsCancellation = True
        bgWorker2.WorkerSupportsCancellation = True

        bgWorker.WorkerReportsProgress = True
        bgWorker2.WorkerReportsProgress = True

    End Sub

    'Command to start a AD data search and display in the grid:
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim txtErrText As String    'Error text to display if something goes wrong

        'Make sure the Entity Key is not empty:
        If My.Settings.EntityKey Is Nothing Then
            txtErrText = "ERROR: The Sync will not work until the Entity ID and Key are set. Go to Settings."
            txtErr.Text = txtErrText
            WriteToLogger(txtErrText, GarmeLixRed)
            Exit Sub
        End If

        'Make sure the LDAP path is not empty:
        If txtLDAPPath.Text = "" Then
            txtErrText = "ERROR: The LDAP Path cannot be empty."
            txtErr.Text = txtErrText
            WriteToLogger(txtErrText, GarmeLixRed)
            Exit Sub
        End If

        'Get the state of the no group mapping registry key
        Dim bytes1 As Byte() = Convert.FromBase64String(Decrypt(My.Computer.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
            "No Group Mapping", Nothing)))
        ' "1" means No Group Mapping is on.
        Dim noGroup As String = Encoding.UTF8.GetString(bytes1)

        'If No Group Mapping is on, the default role must be set; it becomes the GroupTest value
        If noGroup = "1" And My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                    "DefaultRole", Nothing) Is Nothing Then
            GroupTest = String.Empty
            WriteToLogger("ERROR: No Group Mapping is enabled but the default role is not specified. Go to Settings to resolve.", GarmeLixRed)
            Exit Sub
        Else
            Dim returnValue As String = Decrypt(My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool",
                "DefaultRole", Nothing))
            Dim bytes As Byte() = Convert.FromBase64String(returnValue)
            Dim originalString As String = Encoding.UTF8.GetString(bytes)
            ' GroupTest is what GrabADData assigns to a user that no mapped group matched. The
            ' placeholder counts as not set, as in Main_Load.
            If originalString = "-- Select a Role --" Then originalString = My.Settings.DefaultRole
            GroupTest = originalString
        End If

        WriteToLogger("Loading AD data...", GarmeLixBlue)

        'Disable login controls:
        txtUsername.Enabled = False
        txtPassword.Enabled = False
        txtLDAPPath.Enabled = False

        'Make progressbar1 and the grid visible and preset the sync interval:
        pg1perc.Visible = True
        ProgressBar1.Visible = True
        DataGridView1.Visible = True
        ' Presets the interval so Start Sync has a selection to read.
        cmbSyncInt.SelectedItem = "Every 24 hours"

        ' Only fills ChangeAgent when it is empty, so a value already set wins over the box.
        If My.Settings.ChangeAgent = "" Then
            My.Settings.ChangeAgent = txtUsername.Text
        End If

        'Set the datagrid columns (clearing also drops the rows of an earlier search):
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("Role", "Role")
        DataGridView1.Columns("Role").Width = 100
        DataGridView1.Columns.Add("User No", "User No")
        DataGridView1.Columns("User No").Width = 100
        DataGridView1.Columns.Add("login", "login")
        DataGridView1.Columns("login").Width = 100
        DataGridView1.Columns.Add("Full Name", "Full Name")
        DataGridView1.Columns("Full Name").Width = 125
        DataGridView1.Columns.Add("Email", "Email")
        DataGridView1.Columns("Email").Width = 100
        DataGridView1.Columns.Add("Phone Number", "Phone Number")
        DataGridView1.Columns("Phone Number").Width = 100

        'Enable the stop grid search button and disable the start grid search button
        btnSearch.Enabled = False
        btnSearch.Visible = False
        btnStopSearch.Enabled = True
        ' Search stays hidden while bgWorker runs, since RunWorkerAsync throws if the worker is
        ' already busy.
        btnStopSearch.Visible = True

        'Commence population of the ad grid:
        bgWorker.RunWorkerAsync()

    End Sub

    Private Sub btnStopSearch_Click(sender As Object, e As EventArgs) Handles btnStopSearch.Click

        btnStopSearch.Enabled = False
        btnStopSearch.Visible = False
        btnSearch.Enabled = True
        btnSearch.Visible = True
        pg1perc.Visible = False
        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
        DataGridView1.Visible = False
        txtUsername.Enabled = True
        txtPassword.Enabled = True
        txtLDAPPath.Enabled = True

        ' CancelAsync only sets a flag; GrabADData stops at its next result and sets e.Cancel,
        ' after which bgWorker_RunWorkerCompleted clears the grid.
        bgWorker.CancelAsync()

        WriteToLogger(" AD Grid population cancelled. Press 'Search' to begin again.", GarmeLixRed)


    End Sub


    'Gets the AD data and sends the rows to be displayed in another aSync function
    Public Sub GrabADData(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        ' The running count is reported as UserState and becomes ProgressBar1.Value, whose Maximum
        ' is 20000, so the bar covers up to 20000 users and stays full past them.
        Dim usrWithNum As Integer = 0       'start a counter to figure out how many users processed
        Dim adUsername As String = txtUsername.Text 'LDAP username
        Dim adPassword As String = txtPassword.Text     'LDAP password
        Dim ldapPath As String = txtLDAPPath.Text       'LDAP path

        'Build the LDAP connectionstring with DirectoryServices:
        Dim ldapConnection As DirectoryEntry = New DirectoryEntry(ldapPath, adUsername, adPassword)
        Dim searcher As New DirectorySearcher(ldapConnection)
        ' Only person user objects that have the configured email attribute set are returned;
        ' objectCategory=person keeps out computer accounts, whose objectClass also includes user.
        ' Accounts with no email never reach the grid.
        searcher.Filter = "(&(objectClass=User)(objectCategory=person)(" & UAEM & "=*))"
        ' A non-zero PageSize makes the search paged, so FindAll keeps fetching pages past the
        ' server's per-request result limit.
        searcher.PageSize = 20000
        Dim sortOption As New SortOption(UAFN, SortDirection.Ascending)
        searcher.Sort = sortOption

        For Each searchResult As SearchResult In searcher.FindAll
            If Me.bgWorker.CancellationPending = True Then
                e.Cancel = True
                Exit Sub
            End If
            ' strRow is a single shared slot, so the worker waits here until
            ' bgWorker_ProgressChanged has added the previous row to the grid and set blnReported
            ' back to True. Clearing the flag just before ReportProgress and setting it only after
            ' Rows.Add keeps each row from being overwritten before it is shown.
            While Not blnReported
                Threading.Thread.Sleep(1)
            End While
            Dim entry As DirectoryEntry = searchResult.GetDirectoryEntry
            Dim adUserGroup As String = String.Empty
            Dim adName, adUsr, adFullName, adEmail, adPhone As String

            ' Value is Nothing when the attribute is missing, and VB string comparison treats
            ' Nothing as equal to String.Empty, so missing and empty attributes both take the
            ' placeholder.
            If entry.Properties(UAUN).Value = String.Empty Then
                adName = " "
            Else
                adName = entry.Properties(UAUN).Value.ToString
            End If
            If entry.Properties("sAMAccountName").Value = String.Empty Then
                adUsr = " "
            Else
                ' The lowercased account name is what CheckGroup is given for every group test.
                adUsr = entry.Properties("sAMAccountName").Value.ToLower
            End If
            If entry.Properties(UAFN).Value = String.Empty Then
                adFullName = " "
            Else
                adFullName = entry.Properties(UAFN).Value.ToString
            End If
            If entry.Properties(UAEM).Value = String.Empty Then
                adEmail = " "
            Else
                adEmail = entry.Properties(UAEM).Value.ToString
            End If
            If entry.Properties(UAPH).Value = String.Empty Then
                ' A missing phone is sent as the fixed value 10000000000, not as a blank.
                adPhone = "10000000000"
            Else
                adPhone = entry.Properties(UAPH).Value.ToString
            End If

            ' The checks run from UL4 down to UL1 and each match overwrites the one before, so the
            ' lowest-numbered matching level wins: a user in both the UL4 and UL2 groups ends with
            ' "UL2". A level with no group gives GroupTest while nothing has matched. With all four
            ' groups set, a user in no group keeps the empty string, which ProcessADGrid turns into
            ' the default role.
            If UGUL4 <> String.Empty Then
                If CheckGroup(UGUL4, adUsr, txtLDAPPath.Text, txtUsername.Text, txtPassword.Text) = True Then
                    adUserGroup = "UL4"
                End If
            ElseIf adUserGroup = String.Empty Then : adUserGroup = GroupTest
            End If

            If UGUL3 <> String.Empty Then
                If CheckGroup(UGUL3, adUsr, txtLDAPPath.Text, txtUsername.Text, txtPassword.Text) = True Then
                    adUserGroup = "UL3"
                End If
            ElseIf adUserGroup = String.Empty Then : adUserGroup = GroupTest
            End If

            If UGUL2 <> String.Empty Then
                If CheckGroup(UGUL2, adUsr, txtLDAPPath.Text, txtUsername.Text, txtPassword.Text) = True Then
                    adUserGroup = "UL2"
                End If
            ElseIf adUserGroup = String.Empty Then : adUserGroup = GroupTest
            End If

            If UGUL1 <> String.Empty Then
                If CheckGroup(UGUL1, adUsr, txtLDAPPath.Text, txtUsername.Text, txtPassword.Text) = True Then
                    adUserGroup = "UL1"
                End If
            ElseIf adUserGroup = String.Empty Then : adUserGroup = GroupTest
            End If

            ' Order must match the columns added in btnSearch_Click, because ProcessADGrid reads
            ' role, full name, email and phone by index 0, 3, 4 and 5.
            strRow = {adUserGroup, adName, adUsr, adFullName, adEmail, adPhone}

            blnReported = False
            usrWithNum = usrWithNum + 1
            ' The percent argument is ignored; the handler uses only UserState.
            bgWorker.ReportProgress(1, usrWithNum)

        Next

        WriteToLogger("The AD data has been loaded.", GarmeLixBlue)
        WriteToLogger("Processing User Group memberships for Role matching...", GarmeLixBlue)

    End Sub

    'This populates the AD data grid
    Private Sub bgWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles bgWorker.ProgressChanged

        Dim iPercent As Integer

        ' Uses the bar's value from before this row is counted, so the label lags one row. "/"
        ' yields a Double that is rounded on assignment: 500 of 20000 gives 2.5, stored as 2.
        iPercent = ProgressBar1.Value / ProgressBar1.Maximum * 100

        pg1perc.Text = iPercent.ToString & "%"

        DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.RowCount - 1
        DataGridView1.Rows.Add(strRow)

        ProgressBar1.Value = Math.Min(CInt(e.UserState), ProgressBar1.Maximum)
        blnReported = True

    End Sub

    Private Sub bgWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgWorker.RunWorkerCompleted

        ' A cancelled or failed search leaves no partial rows in the grid.
        If e.Cancelled = True Or Not IsNothing(e.Error) Then    'Cancelled or Error:
            DataGridView1.Rows.Clear()
        Else    'Completed:
            pg1perc.Text = "100%"
            ProgressBar1.Value = ProgressBar1.Maximum
            ProgressBar2.Visible = True
            txtUsername.Enabled = True
            txtPassword.Enabled = True
            txtLDAPPath.Enabled = True
            btnExportToExcel.Visible = True
            btnStartSync.Visible = True
            txtSyncStatus.Visible = True
            cmbSyncInt.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label6.Visible = True
            lblCountdown.Visible = True
            btnStartSync.Text = "Start Sync"

        End If

        ' SyncState 1 here means the countdown ran out while syncing, so the reloaded rows are
        ' posted right away. A reload that failed or was cancelled posts nothing; the countdown
        ' goes on and the next one reads the directory again.
        If SyncState = 1 And e.Cancelled = False And IsNothing(e.Error) Then       '  SyncState = 1 means the sync timer is running and new data has been loaded
            ReProcessADGrid()
        End If

    End Sub

    Private Sub BtnStartSync_Click(sender As Object, e As EventArgs) Handles btnStartSync.Click


        ' SyncState 0 means idle with the button reading Start Sync; 1 means a sync is running and
        ' the button reads Stop Sync.
        If SyncState = 0 Then
            'SyncState 0 means that the button is in the GO state. Now start the sync
            pb2perc.Visible = True
            txtUsername.Enabled = False
            txtPassword.Enabled = False
            txtLDAPPath.Enabled = False
            DataGridView1.Enabled = False
            cmbSyncInt.Enabled = False
            btnSearch.Enabled = False
            btnStopSearch.Enabled = False
            btnExportToExcel.Enabled = False
            btnStartSync.Text = "Stop Sync"
            SyncState = 1

            'Get the timer interval
            If cmbSyncInt.SelectedItem.ToString = "Every 6 hours" Then
                CountDownFrom = TimeSpan.FromSeconds(21600)
            ElseIf cmbSyncInt.SelectedItem.ToString = "Every 12 hours" Then
                CountDownFrom = TimeSpan.FromSeconds(43200)
            ElseIf cmbSyncInt.SelectedItem.ToString = "Every 24 hours" Then
                CountDownFrom = TimeSpan.FromSeconds(86400)
            Else
                CountDownFrom = TimeSpan.FromSeconds(86400)
            End If

            'Start the countdown timer
            Timer1.Interval = 100
            Timer1.Start()
            stpw.Reset()
            stpw.Start()

            'Start the async function to process data and do the sync with PA:
            WriteToLogger("Sync Started at " & Date.Now.ToString, Color.Green)
            txtSyncStatus.Text = "Sync Started at " & Date.Now.ToString & Chr(13) & Chr(10)
            bgWorker2.RunWorkerAsync()

        ElseIf SyncState = 1 Then
            'SyncState 1 means that the button is in the STOP state. Now stop the sync:
            Timer1.Stop()
            stpw.Stop()
            ProgressBar2.Value = 0
            ProgressBar2.Visible = False
            txtUsername.Enabled = True
            txtPassword.Enabled = True
            txtLDAPPath.Enabled = True
            DataGridView1.Enabled = True
            cmbSyncInt.Enabled = True
            btnSearch.Enabled = True
            btnStopSearch.Enabled = True
            btnStartSync.Text = "Start Sync"
            SyncState = 0
            ' Only stops bgWorker2 between rows; a post already sent is finished.
            bgWorker2.CancelAsync()
            WriteToLogger("Sync Stopped at " & Date.Now.ToString, Color.Green)
            txtSyncStatus.Text += "Sync Stopped at " & Date.Now.ToString & Chr(13) & Chr(10)
        End If

    End Sub

    'This handles the AD directory processing and posting to the API
    Public Sub ProcessADGrid(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker2.DoWork
        Dim postResult As Object

        WriteToLogger("Directory Processing starting...", GarmeLixBlue)

        Dim usrWithNum As Integer = 0      'A counter for the number of users processed

        ' IsNewRow marks the empty entry row the grid shows at the end; it is skipped, with no
        ' progress report.
        For Each row As DataGridViewRow In DataGridView1.Rows

            If Me.bgWorker2.CancellationPending = True Then
                e.Cancel = True
                Exit Sub
            End If

            ' Same handshake as the directory search: strRow2 holds one message, and
            ' bgWorker2_ProgressChanged sets blnReported2 back to True only after writing it to
            ' the status box and the log.
            While Not blnReported2
                Threading.Thread.Sleep(1)
            End While

            Dim CurrentRowJSON As String = ""
            Dim role As String          'The Role
            Dim blnRA As String         'Should emails be sent?

            'Build the JSON string for the API Post:
            If row.IsNewRow = True Then
                'If this is the last row, do nothing with it
                Continue For
            Else        'If it's not the last row:

                'Get the logged in tech for the change agent:
                Dim strSlash As String = My.Settings.ChangeAgent
                Dim strLoggedInTech As String = strSlash.Substring(strSlash.LastIndexOf("\") + 1)

                'Build the JSON string:
                If row.Cells(0).Value.ToString = "" Then
                    'Use the default role if nothing is detected in the grid:
                    role = My.Settings.DefaultRole
                ElseIf row.Cells(0).Value.ToString = "No" Then
                    'If it's "No" assign nothing:
                    role = row.Cells(0).Value.ToString
                Else
                    'Otherwise just assign what was matched:
                    role = row.Cells(0).Value.ToString
                End If

                'Check the blnRA value:
                If My.Settings.SendEmail = "Yes" Then
                    blnRA = "1"
                Else
                    blnRA = "0"
                End If

                'Create the LDAP connectorstring:
                CurrentRowJSON = "{""oLdapUser"": {""FullName"":" & Chr(34) _
                                & JsonEscape(row.Cells(3).Value.ToString.Replace(",", "")) & Chr(34) & "," _
                                & Chr(34) & "Email""" & ":" & Chr(34) & JsonEscape(row.Cells(4).Value.ToString) _
                                & Chr(34) & "," _
                                & Chr(34) & "Phone" & Chr(34) & ":" & Chr(34) _
                                & JsonEscape(row.Cells(5).Value.ToString) _
                                & Chr(34) & "," _
                                & Chr(34) & "Role" & Chr(34) & ":" & Chr(34) & JsonEscape(role) & Chr(34) & "," _
                                & Chr(34) & "ChangeAgent" & Chr(34) _
                                & ":" & Chr(34) & JsonEscape(strLoggedInTech) & Chr(34) & "," _
                                & Chr(34) & "SendEmail" & Chr(34) _
                                & ":" & Chr(34) & blnRA _
                                & Chr(34) & "}}"


                'Post the JSON:
                postResult = CommonStuff.PostRESTDataNoAuth(
                                                        CommonStuff.DefaultAPIUrl & "/org/" _
                                                        & My.Settings.EntityID & "/ldap/user",
                                                        CurrentRowJSON)

                ' postResult is compared as a string. The known codes become readable messages;
                ' any other reply is shown after the user's full name.
                Select Case postResult
                    Case "ERR001"
                        strRow2 = "The organization does not exist"
                    Case "ERR002"
                        strRow2 = "The org key is not valid or enabled"
                    Case "ERR003"
                        strRow2 = row.Cells(3).Value.ToString & ": Invalid Role"
                    Case "INFO001"
                        strRow2 = row.Cells(3).Value.ToString & ": The User already exists, " _
                                    & "skipping [CreateUser]; checking to see if the user needs " _
                                    & "to be added to the org."
                    Case "MSG01"
                        strRow2 = row.Cells(3).Value.ToString & ": The User account was " _
                                    & "successfully created."
                    Case Else
                        strRow2 = row.Cells(3).Value.ToString + ": " + postResult
                End Select

            End If

            'Ensure the async function can update the UI:
            blnReported2 = False

            usrWithNum = usrWithNum + 1
            bgWorker2.ReportProgress(1, usrWithNum)

        Next

        WriteToLogger("Directory Processing completed.", GarmeLixBlue)

    End Sub


    'This handles the AD directory processing and posting to the API after the directory loaded
    'again after a sync timer timeout event
    Public Sub ReProcessADGrid()
        Dim postResult As Object

        txtSyncStatus.Text = ""

        pb2perc.Visible = True
        txtUsername.Enabled = False
        txtPassword.Enabled = False
        txtLDAPPath.Enabled = False
        DataGridView1.Enabled = False
        cmbSyncInt.Enabled = False
        btnSearch.Enabled = False
        btnStopSearch.Enabled = False
        btnExportToExcel.Enabled = False
        btnStartSync.Text = "Stop Sync"
        SyncState = 1

        'Get the timer interval
        If cmbSyncInt.SelectedItem.ToString = "Every 6 hours" Then
            CountDownFrom = TimeSpan.FromSeconds(21600)
        ElseIf cmbSyncInt.SelectedItem.ToString = "Every 12 hours" Then
            CountDownFrom = TimeSpan.FromSeconds(43200)
        ElseIf cmbSyncInt.SelectedItem.ToString = "Every 24 hours" Then
            CountDownFrom = TimeSpan.FromSeconds(86400)
        Else
            CountDownFrom = TimeSpan.FromSeconds(86400)
        End If

        'Start the countdown timer
        Timer1.Interval = 100
        Timer1.Start()
        stpw.Reset()
        stpw.Start()

        'Process the data and do the sync with PA:
        WriteToLogger("Sync Started at " & Date.Now.ToString, Color.Green)
        txtSyncStatus.Text = "Sync Started at " & Date.Now.ToString & Chr(13) & Chr(10)

        WriteToLogger("Directory Processing starting...", GarmeLixBlue)

        Try
            For Each row As DataGridViewRow In DataGridView1.Rows
                Dim CurrentRowJSON As String = ""

                'Build the JSON string for the API Post:
                If row.IsNewRow = True Then
                    'If this is the last row, do nothing with it
                Else        'If it's not the last row:

                    Try
                        'Get the logged in tech for the change agent:
                        Dim strSlash As String = My.Settings.ChangeAgent
                        Dim strLoggedInTech As String = strSlash.Substring(strSlash.LastIndexOf("\") + 1)

                        'Build the JSON string:
                        Dim role As String          'The Role
                        Dim blnRA As String         'Should emails be sent?

                        ' Looks up the role by column name and FormattedValue, where ProcessADGrid
                        ' uses Cells(0).Value; both rely on the Role column being first.
                        If row.Cells.Item("Role").FormattedValue = "" Then
                            'Use the default role if nothing is detected in the grid:
                            role = My.Settings.DefaultRole
                        ElseIf row.Cells.Item("Role").FormattedValue = "No" Then
                            'If it's "No" assign nothing:
                            role = row.Cells.Item("Role").FormattedValue
                        Else
                            'Otherwise just assign what was matched:
                            role = row.Cells.Item("Role").FormattedValue
                        End If

                        'Check the blnRA value:
                        If My.Settings.SendEmail = "Yes" Then
                            blnRA = "1"
                        Else
                            blnRA = "0"
                        End If


                        'Create the LDAP connectorstring:
                        CurrentRowJSON = "{""oLdapUser"": {""FullName"":" & Chr(34) _
                                        & JsonEscape(row.Cells(3).Value.ToString) & Chr(34) & "," _
                                        & Chr(34) & "Email""" & ":" & Chr(34) & JsonEscape(row.Cells(4).Value.ToString) _
                                        & Chr(34) & "," _
                                        & Chr(34) & "Phone" & Chr(34) & ":" & Chr(34) _
                                        & JsonEscape(row.Cells(5).Value.ToString) _
                                        & Chr(34) & "," _
                                        & Chr(34) & "Role" & Chr(34) & ":" & Chr(34) & JsonEscape(role) & Chr(34) & "," _
                                        & Chr(34) & "ChangeAgent" & Chr(34) _
                                        & ":" & Chr(34) & JsonEscape(strLoggedInTech) & Chr(34) & "," _
                                        & Chr(34) & "SendEmail" & Chr(34) _
                                        & ":" & Chr(34) & blnRA _
                                        & Chr(34) & "}}"

                        ' The whole request body, including email and phone, is written to the
                        ' activity log on every cycle.
                        WriteToLogger(CurrentRowJSON, Color.Pink)

                        'Post the JSON:
                        postResult = CommonStuff.PostRESTDataNoAuth(
                                                        CommonStuff.DefaultAPIUrl & "/org/" _
                                                        & My.Settings.EntityID & "/ldap/user",
                                                        CurrentRowJSON)

                        Select Case postResult
                            Case "ERR001"
                                strRow2 = "The organization does not exist"
                            Case "ERR002"
                                strRow2 = "The org key is not valid or enabled"
                            Case "ERR003"
                                strRow2 = row.Cells(3).Value.ToString & ": Invalid Role"
                            Case "INFO001"
                                strRow2 = row.Cells(3).Value.ToString & ": The User already exists, " _
                                        & "skipping [CreateUser]; checking to see if the user needs " _
                                        & "to be added to the org."
                            Case "MSG01"
                                strRow2 = row.Cells(3).Value.ToString _
                                        & ": The User account was successfully created."
                            Case Else
                                strRow2 = row.Cells(3).Value.ToString + ": " + postResult
                        End Select

                        txtSyncStatus.AppendText(strRow2 & Chr(13) & Chr(10))

                    Catch ex As Exception
                        WriteToLogger("ERROR: " & ex.Message, GarmeLixRed)
                        txtErr.Text += "ERROR: " & ex.Message
                    End Try


                End If

            Next

            'Commence the reconciliation and sync procedure:
            SyncADGrid()

        Catch ex As Exception
            WriteToLogger("ERROR: " & ex.Message, GarmeLixRed)
            txtErr.Text += "ERROR: " & ex.Message
        End Try

        WriteToLogger("Directory Processing completed.", GarmeLixBlue)

    End Sub


    'Update the progress bar for the ProcessADGrid function
    Private Sub bgWorker2_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles bgWorker2.ProgressChanged

        Dim numPB2 As Integer
        ' Same one-row lag as the search bar. Math.Round rounds half to even: 100 of 20000 gives
        ' 0.5, shown as 0%.
        numPB2 = Math.Round(ProgressBar2.Value / ProgressBar2.Maximum * 100)
        pb2perc.Text = numPB2.ToString() & "%"

        txtSyncStatus.AppendText(strRow2 & Chr(13) & Chr(10))
        WriteToLogger(Date.Now.ToString() & " - " + strRow2, Color.Black)

        ProgressBar2.Value = Math.Min(CInt(e.UserState), ProgressBar2.Maximum)
        blnReported2 = True

    End Sub

    'When the ProcessADGrid function is done:
    Private Sub bgWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgWorker2.RunWorkerCompleted
        ' A cancelled or failed run skips the final sync call, so the service only gets the sync
        ' flag after a complete pass.
        If e.Cancelled = True Or Not IsNothing(e.Error) Then    'Cancelled or error
            txtSyncStatus.Text += Date.Now.ToString & " - Sync Cancelled."
        Else

            pb2perc.Text = "100%"
            ProgressBar2.Value = ProgressBar2.Maximum
            btnExportToExcel.Visible = True
            btnStartSync.Visible = True
            txtSyncStatus.Visible = True
            cmbSyncInt.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label6.Visible = True
            lblCountdown.Visible = True

            ' Credentials are re-enabled only if the user pressed Stop Sync while the rows were
            ' being posted.
            If SyncState = 0 Then
                txtUsername.Enabled = True
                txtPassword.Enabled = True
                txtLDAPPath.Enabled = True
            End If

            'Commence the reconciliation and sync procedure:
            SyncADGrid()

        End If

    End Sub

    'This function sends the LDAP sync flag to the API
    Public Sub SyncADGrid()
        Dim CurrentRowJSON As String

        CurrentRowJSON = ""

        'Get the logged in tech for the change agent:
        Dim strSlash As String = My.Settings.ChangeAgent
        Dim strLoggedInTech As String = strSlash.Substring(strSlash.LastIndexOf("\") + 1)

        Try
            CurrentRowJSON = "{""oLdapSync"": {""ChangeAgent"":" _
                            & Chr(34) & JsonEscape(strLoggedInTech) & Chr(34) & "}}"

            txtSyncStatus.Text += ("AD/PA Recon and Sync has started..." & Chr(13) & Chr(10))
            WriteToLogger(CurrentRowJSON, Color.Pink)

            'Post the JSON:
            WriteToLogger(CommonStuff.PostRESTDataNoAuth(
                                    CommonStuff.DefaultAPIUrl & "/org/" _
                                    & My.Settings.EntityID & "/ldap/sync",
                                    CurrentRowJSON), GarmeLixBlue)

        Catch ex As Exception
            WriteToLogger("ERROR: " & ex.Message, GarmeLixRed)
            txtErr.Text += "ERROR: " & ex.Message
        End Try

    End Sub

    'This should display the ActivityLogger
    Private Sub ActivityLoggerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActivityLoggerToolStripMenuItem.Click
        ActivityLogger.Show()
    End Sub

    'Sets up the Quit control
    Private Sub QuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem.Click
        Timer1.Stop()
        stpw.Stop()
        WriteToLogger("ERROR: The application was quit and the sync was stopped at " & Date.Now.ToString, Color.Green)
        Application.Exit()
    End Sub

    'Enables the Settings menu to show
    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        Settings.Show()
    End Sub

    'This should display the Help window
    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        Help.Show()
    End Sub

    'Handles the sync timer and updates the label
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The stopwatch, not the count of ticks, measures the interval, so late ticks do not drift
        ' the countdown. The "hh" format shows only the hours part, which is enough because the
        ' longest interval is 24 hours and the first tick is already below that.
        Dim timeleft As TimeSpan = (CountDownFrom - stpw.Elapsed)
        If timeleft.TotalMilliseconds > 0.0 Then
            'isnt time up yet
            lblCountdown.Text = (timeleft.ToString("hh\:mm\:ss\.f"))
        Else
            lblCountdown.Text = ("00:00:00.0")
            ' When time is up the grid is emptied and the directory search reruns; because
            ' SyncState is still 1, bgWorker_RunWorkerCompleted then calls ReProcessADGrid, which
            ' posts the fresh rows and restarts the countdown.
            DataGridView1.Rows.Clear()
            bgWorker.RunWorkerAsync()
            stpw.Reset()
            stpw.Restart()
        End If
    End Sub

    'Escapes a value for use inside a JSON string literal
    Private Shared Function JsonEscape(value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                Case """"c
                    sb.Append("\""")
                Case "\"c
                    sb.Append("\\")
                Case Else
                    If AscW(c) < &H20 Then
                        sb.Append("\u").Append(AscW(c).ToString("x4"))
                    Else
                        sb.Append(c)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    'Export to excel the AD Grid
    Private Sub btnExportToExcel_Click(sender As Object, e As EventArgs) Handles btnExportToExcel.Click
        Dim saveFileDialog1 As New SaveFileDialog

        ' CreatePrompt asks before a new file is created. In the filter, the part after the bar,
        ' *.xlsx, is the pattern the dialog lists and the extension it adds.
        saveFileDialog1.CreatePrompt = True
        saveFileDialog1.FileName = "ADQueryExport"
        saveFileDialog1.Filter = "Excel (*.xls) |*.xlsx"
        If saveFileDialog1.ShowDialog = DialogResult.OK Then
            ExportToExcel(saveFileDialog1.FileName, Me.DataGridView1)
            WriteToLogger("AD Table exported to excel", GarmeLixBlue)
        End If
    End Sub
End Class
