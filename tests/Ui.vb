Imports System.Threading
Imports Microsoft.Win32

' Runs test code on one UI thread with a message loop, the thread the program's default form
' instances (My.Forms) belong to, so background workers and Invoke behave as in the program.
Module Ui
    Private Host As Form
    Private Stopping As Boolean
    Private UiThread As Thread

    Public Sub Run(action As Action)
        If UiThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            UiThread = New Thread(Sub()
                                      Host = New Form()
                                      Dim handle As IntPtr = Host.Handle
                                      ready.Set()
                                      Do Until Stopping
                                          Application.DoEvents()
                                          Thread.Sleep(5)
                                      Loop
                                  End Sub)
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.IsBackground = True
            UiThread.Start()
            ready.WaitOne()
        End If
        Host.Invoke(action)
    End Sub

    ' Ends the UI thread after the last test, before the runner unloads the domain.
    Public Sub [Stop]()
        Reset()
        Stopping = True
        UiThread.Join()
    End Sub

    Public Function [Get](Of T)(value As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = value())
        Return result
    End Function

    ' Waits on the test thread, with the UI thread free to handle events, until the condition
    ' read on the UI thread holds.
    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until [Get](condition)
            If Date.Now > deadline Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Thread.Sleep(100)
        Loop
    End Sub

    Public Const KeyPath As String = "HKEY_CURRENT_USER\Software\Punch Technologies, Inc.\LDAP Sync Tool"

    ' Stores a value the way Settings does: UTF-8, Base64, then CommonStuff.Encrypt.
    Public Sub Store(name As String, value As String)
        Registry.SetValue(KeyPath, name, CommonStuff.Encrypt(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(value))))
    End Sub

    ' Clears the stored settings and every open form of the program, for a test to start anew.
    Public Sub Reset()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Punch Technologies, Inc.", False)
        For Each setting As Configuration.SettingsProperty In Global.QuavaVan.My.MySettings.Default.Properties
            Global.QuavaVan.My.MySettings.Default(setting.Name) = ""
        Next
        CloseForms()
    End Sub

    ' Closes the program's forms, as a restart of the program does.
    Public Sub CloseForms()
        Run(Sub()
                For Each form As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Host).ToList()
                    form.Dispose()
                Next
                Forms.ActivityLogger = Nothing
                Forms.Main = Nothing
            End Sub)
    End Sub

    Public ReadOnly Property Log As String
        Get
            Return [Get](Function() Forms.ActivityLogger.rtcLogger.Text)
        End Get
    End Property

    ' The program's default form instances of the UI thread; use inside Run.
    Public ReadOnly Property Forms As Global.QuavaVan.My.MyProject.MyForms
        Get
            Return Global.QuavaVan.My.MyProject.Forms
        End Get
    End Property
End Module

Public Class UiFixture
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
End Class

<CollectionDefinition("UI")>
Public Class UiCollection
    Implements ICollectionFixture(Of UiFixture)
End Class
