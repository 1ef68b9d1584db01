Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.DirectoryServices
Imports Microsoft.Win32
Imports OfficeOpenXml

''' <summary>
''' Helpers shared by the forms: the registry cipher, the activity log, the API calls, the
''' directory group test and the Excel export.
''' </summary>
Public Module CommonStuff

    Public GarmeLixBlue As Color = Color.FromArgb(92, 184, 225)

    ''' <summary>
    ''' The folder the Activity Logger's Save writes ActivityLogger.rtf into.
    ''' </summary>
    Public ReadOnly LogOutput As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

    ''' <summary>
    ''' The API's base URL, from the DefaultAPIUrl entry of the program's config file.
    ''' </summary>
    Public ReadOnly Property DefaultAPIUrl As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("DefaultAPIUrl")
        End Get
    End Property

    'The registry values are AES encrypted; the IV goes in front of the cipher text and the whole is stored as Base64.
    Private ReadOnly CipherKey As Byte() = New Rfc2898DeriveBytes("LDAP Sync Tool registry settings",
                                            Encoding.UTF8.GetBytes("QuavaVan.Settings"), 1000).GetBytes(32)

    Public Function Encrypt(text As String) As String
        Using aes As Aes = Aes.Create()
            aes.Key = CipherKey
            aes.GenerateIV()
            Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
            Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
            Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
        End Using
    End Function

    Public Function Decrypt(text As String) As String
        If text Is Nothing Then Return ""
        Dim data As Byte() = Convert.FromBase64String(text)
        Using aes As Aes = Aes.Create()
            aes.Key = CipherKey
            aes.IV = data.Take(16).ToArray()
            Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
        End Using
    End Function

    ''' <summary>
    ''' Adds a line in the given colour to the Activity Logger of the UI thread; calls from the
    ''' background workers are passed on to that thread.
    ''' </summary>
    Public Sub WriteToLogger(text As String, colour As Color)
        If Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0).InvokeRequired Then
            Application.OpenForms(0).Invoke(Sub() WriteToLogger(text, colour))
            Return
        End If
        With My.Forms.ActivityLogger.rtcLogger
            ' Mono drops SelectionColor on a box whose handle is not made yet (the logger not yet shown).
            Dim handle As IntPtr = .Handle
            .SelectionStart = .TextLength
            .SelectionLength = 0
            .SelectionColor = colour
            .SelectedText = text & vbLf
        End With
    End Sub

    Public Function RegistryValueExists(root As RegistryKey, subKey As String, valueName As String) As Boolean
        Using key As RegistryKey = root.OpenSubKey(subKey)
            Return key IsNot Nothing AndAlso key.GetValue(valueName) IsNot Nothing
        End Using
    End Function

    Public Function PostRESTDataNoAuth(url As String, json As String) As String
        Using client As New WebClient()
            client.Encoding = Encoding.UTF8
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return client.UploadString(url, json)
        End Using
    End Function

    ''' <summary>
    ''' True when the API at DefaultAPIUrl answers at all, whatever its status code.
    ''' </summary>
    Public Function HaveInternetConnection() As Boolean
        Try
            Dim request As WebRequest = WebRequest.Create(DefaultAPIUrl)
            request.Timeout = 5000
            request.GetResponse().Close()
            Return True
        Catch ex As WebException When ex.Response IsNot Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub CheckEntityStatus()
        If String.IsNullOrEmpty(My.Settings.EntityID) Or String.IsNullOrEmpty(My.Settings.EntityKey) Then
            Dim txtErrText As String = "ERROR: The Entity ID or the Entity Key is not set. Go to Settings."
            My.Forms.Main.txtErr.Text = txtErrText
            WriteToLogger(txtErrText, My.Forms.Main.GarmeLixRed)
        End If
    End Sub

    ''' <summary>
    ''' True when the directory's group of that name lists the user (by sAMAccountName) as a member.
    ''' </summary>
    Public Function CheckGroup(group As String, user As String, ldapPath As String, username As String, password As String) As Boolean
        Dim root As New DirectoryEntry(ldapPath, username, password)
        Dim searcher As New DirectorySearcher(root)
        searcher.Filter = "(&(objectClass=User)(sAMAccountName=" & user & "))"
        Dim users As SearchResultCollection = searcher.FindAll
        If users.Count = 0 Then Return False
        Dim userDN As String = users(0).GetDirectoryEntry.Properties("distinguishedName").Value
        searcher.Filter = "(&(objectClass=Group)(cn=" & group & ")(member=" & userDN & "))"
        Return searcher.FindAll.Count > 0
    End Function

    ''' <summary>
    ''' Saves the grid as an .xlsx file: the column headers in the first row, then one row per grid
    ''' row, leaving out the grid's empty new-row.
    ''' </summary>
    Public Sub ExportToExcel(fileName As String, grid As DataGridView)
        Using package As New ExcelPackage()
            Dim sheet As ExcelWorksheet = package.Workbook.Worksheets.Add("AD Query")
            For c As Integer = 0 To grid.Columns.Count - 1
                sheet.Cells(1, c + 1).Value = grid.Columns(c).HeaderText
            Next
            Dim r As Integer = 2
            For Each row As DataGridViewRow In grid.Rows
                If Not row.IsNewRow Then
                    For c As Integer = 0 To grid.Columns.Count - 1
                        sheet.Cells(r, c + 1).Value = row.Cells(c).Value
                    Next
                    r += 1
                End If
            Next
            package.SaveAs(New FileInfo(fileName))
        End Using
    End Sub

End Module
