' Stand-in for the organisation's REST API: an HttpListener on 127.0.0.1 with the port from the
' command line. The organisations come from orgs.txt beside the exe; users are kept in memory.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Module ApiServer

    Private ReadOnly Orgs As New Dictionary(Of String, Boolean)
    Private ReadOnly Users As New Dictionary(Of String, Dictionary(Of String, Object))

    Sub Main(args As String())
        For Each line As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "orgs.txt"))
            Dim parts As String() = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 2 AndAlso Not line.StartsWith("#") Then
                Orgs(parts(0)) = parts(1) = "yes"
                Users(parts(0)) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            End If
        Next
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("API stand-in listening on port " & args(0))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim body As String = New StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd()
            Dim answer As String
            Try
                answer = Handle(context.Request.HttpMethod, context.Request.Url.AbsolutePath, body)
            Catch ex As Exception
                answer = "ERROR: " & ex.Message
            End Try
            Console.WriteLine(context.Request.HttpMethod & " " & context.Request.Url.AbsolutePath & " " & body & " -> " & answer)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(answer)
            context.Response.ContentType = "text/plain"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ' Answers POST /org/{id}/ldap/user and POST /org/{id}/ldap/sync; anything else gets "OK".
    Function Handle(method As String, urlPath As String, body As String) As String
        Dim parts As String() = urlPath.Trim("/"c).Split("/"c)
        If method <> "POST" OrElse parts.Length <> 4 OrElse parts(0) <> "org" OrElse parts(2) <> "ldap" Then Return "OK"
        Dim org As String = parts(1)
        If Not Orgs.ContainsKey(org) Then Return "ERR001"
        If Not Orgs(org) Then Return "ERR002"
        Dim json = CType(New JavaScriptSerializer().DeserializeObject(body), Dictionary(Of String, Object))
        If parts(3) = "sync" Then
            Dim agent As Object = CType(json("oLdapSync"), Dictionary(Of String, Object))("ChangeAgent")
            Return "Sync by " & agent.ToString() & ": org " & org & " holds " & Users(org).Count & " users"
        End If
        Dim user = CType(json("oLdapUser"), Dictionary(Of String, Object))
        If Not {"UL1", "UL2", "UL3", "UL4", "UL5", "No"}.Contains(user("Role").ToString()) Then Return "ERR003"
        Dim email As String = user("Email").ToString()
        Dim known As Boolean = Users(org).ContainsKey(email)
        Users(org)(email) = user
        Return If(known, "INFO001", "MSG01")
    End Function

End Module
