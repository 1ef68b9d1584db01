' Stand-in for System.DirectoryServices, whose Mono copy cannot sort (DirectorySearcher.Sort throws
' NotImplementedException). Only the members the program calls; the LDAP work is handed on to
' Novell.Directory.Ldap. Paths look like LDAP://host:port/base-dn.
Imports System.Collections.Generic
Imports System.Linq
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    Public Enum SortDirection
        Ascending
        Descending
    End Enum

    Public Class SortOption
        Public Property PropertyName As String
        Public Property Direction As SortDirection

        Public Sub New(propertyName As String, direction As SortDirection)
            Me.PropertyName = propertyName
            Me.Direction = direction
        End Sub
    End Class

    Public Class PropertyValueCollection
        Inherits List(Of Object)

        ' Nothing when the attribute is missing, the value when it has one, else all values.
        Public ReadOnly Property Value As Object
            Get
                If Count = 0 Then Return Nothing
                If Count = 1 Then Return Me(0)
                Return ToArray()
            End Get
        End Property
    End Class

    Public Class DirectoryEntry
        Friend ReadOnly Host As String
        Friend ReadOnly Port As Integer
        Friend ReadOnly DN As String
        Friend ReadOnly Username As String
        Friend ReadOnly Password As String
        Private ReadOnly Attributes As New Dictionary(Of String, PropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(path As String, username As String, password As String)
            Dim rest As String = path.Substring(path.IndexOf("//") + 2)
            Dim slash As Integer = rest.IndexOf("/"c)
            Dim server As String = If(slash < 0, rest, rest.Substring(0, slash))
            DN = If(slash < 0, "", rest.Substring(slash + 1))
            Host = server.Split(":"c)(0)
            Port = If(server.Contains(":"), Integer.Parse(server.Split(":"c)(1)), 389)
            Me.Username = username
            Me.Password = password
        End Sub

        Friend Sub New(root As DirectoryEntry, entry As LdapEntry)
            Me.New("LDAP://" & root.Host & ":" & root.Port & "/" & entry.DN, root.Username, root.Password)
            For Each attribute As LdapAttribute In entry.getAttributeSet()
                Properties(attribute.Name).AddRange(attribute.StringValueArray)
            Next
            ' Active Directory holds every object's DN as its distinguishedName attribute.
            If Properties("distinguishedName").Count = 0 Then Properties("distinguishedName").Add(entry.DN)
        End Sub

        Public ReadOnly Property Properties(name As String) As PropertyValueCollection
            Get
                If Not Attributes.ContainsKey(name) Then Attributes(name) = New PropertyValueCollection()
                Return Attributes(name)
            End Get
        End Property

        ' The relative name as Active Directory gives it, e.g. "CN=Sales".
        Public ReadOnly Property Name As String
            Get
                Dim rdn As String = DN.Split(","c)(0)
                Dim equals As Integer = rdn.IndexOf("="c)
                Return rdn.Substring(0, equals).ToUpperInvariant() & rdn.Substring(equals)
            End Get
        End Property
    End Class

    Public Class SearchResult
        Private ReadOnly Entry As DirectoryEntry

        Friend Sub New(entry As DirectoryEntry)
            Me.Entry = entry
        End Sub

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return Entry
        End Function
    End Class

    Public Class SearchResultCollection
        Inherits List(Of SearchResult)
    End Class

    Public Class DirectorySearcher
        Private ReadOnly Root As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        ' Kept for the callers; the server's size limit is not reached by this directory.
        Public Property PageSize As Integer
        Public Property Sort As SortOption

        Public Sub New(searchRoot As DirectoryEntry)
            Root = searchRoot
        End Sub

        ' One open connection per server and account, kept for the program's life: Novell's reader
        ' thread can fail on a stream that Disconnect has just closed, which ends the program.
        Private Shared ReadOnly Connections As New Dictionary(Of String, LdapConnection)

        ' The entries below the root that match Filter, in the order of Sort when one is set.
        Public Function FindAll() As SearchResultCollection
            Dim entries As New List(Of DirectoryEntry)
            Dim key As String = Root.Host & ":" & Root.Port & "/" & Root.Username & "/" & Root.Password
            SyncLock Connections
                If Not Connections.ContainsKey(key) OrElse Not Connections(key).Connected Then
                    Dim connection As New LdapConnection()
                    connection.Connect(Root.Host, Root.Port)
                    connection.Bind(Root.Username, Root.Password)
                    Connections(key) = connection
                End If
                Dim results As LdapSearchResults = Connections(key).Search(Root.DN, LdapConnection.SCOPE_SUB, Filter, Nothing, False)
                While results.hasMore()
                    entries.Add(New DirectoryEntry(Root, results.next()))
                End While
            End SyncLock
            If Sort IsNot Nothing Then
                Dim sortKey As Func(Of DirectoryEntry, String) = Function(e) If(e.Properties(Sort.PropertyName).Value, "").ToString()
                entries = If(Sort.Direction = SortDirection.Ascending,
                             entries.OrderBy(sortKey, StringComparer.CurrentCultureIgnoreCase),
                             entries.OrderByDescending(sortKey, StringComparer.CurrentCultureIgnoreCase)).ToList()
            End If
            Dim collection As New SearchResultCollection()
            collection.AddRange(entries.Select(Function(e) New SearchResult(e)))
            Return collection
        End Function
    End Class

End Namespace
