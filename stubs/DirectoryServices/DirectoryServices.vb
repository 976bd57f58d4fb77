' Stand-in for System.DirectoryServices, whose directory bind (DirectoryEntry.NativeObject) Mono does
' not implement. It holds only the members that Authentication.aspx calls and does the work against
' the LDAP server through Mono's LDAP client, Novell.Directory.Ldap. Each connection ends with an
' unbind, which has the server close it: the client's reader thread then reads the end of the stream
' and shuts the connection down itself (its Disconnect aborts that thread and closes the stream under
' it, which can end the process).
Imports System.Collections
Imports System.Collections.Generic
Imports System.Threading
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    Public Enum AuthenticationTypes
        None = 0
        FastBind = 32
    End Enum

    ''' <summary>The LDAP search scopes, numbered as the protocol numbers them.</summary>
    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    ''' <summary>An entry of the directory at a path "LDAP://host[:port][/base DN]", with the account that binds to it.</summary>
    Public Class DirectoryEntry
        Implements IDisposable

        Private ReadOnly _path As String
        Private _connection As LdapConnection

        Public Property Username As String
        Public Property Password As String

        Public Sub New(path As String, username As String, password As String)
            _path = path
            Me.Username = username
            Me.Password = password
        End Sub

        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            Me.New(path, username, password)
        End Sub

        ''' <summary>Binds to the directory as Username with Password; throws when the directory refuses them.</summary>
        Public ReadOnly Property NativeObject As Object
            Get
                Dim connection As LdapConnection = Bind()
                Unbind(connection)
                Return connection
            End Get
        End Property

        ''' <summary>"host[:port]" of the path.</summary>
        Friend ReadOnly Property Server As String
            Get
                Return _path.Substring("LDAP://".Length).Split("/"c)(0)
            End Get
        End Property

        ''' <summary>The DN of the path ("" for the server's root).</summary>
        Friend ReadOnly Property BaseDn As String
            Get
                Dim rest As String = _path.Substring("LDAP://".Length)
                Dim slash As Integer = rest.IndexOf("/"c)
                Return If(slash < 0, "", rest.Substring(slash + 1))
            End Get
        End Property

        ''' <summary>A connection to the server bound as Username; the caller ends it with Unbind.</summary>
        Friend Function Bind() As LdapConnection
            Dim hostPort As String() = Server.Split(":"c)
            Dim connection As New LdapConnection()
            _connection = connection
            connection.Connect(hostPort(0), If(hostPort.Length > 1, CInt(hostPort(1)), LdapConnection.DEFAULT_PORT))
            Try
                connection.Bind(Username, Password)
            Catch
                Unbind(connection)
                Throw
            End Try
            Return connection
        End Function

        ''' <summary>Asks the server to close the connection and waits until the client's reader thread has seen it closed.</summary>
        Friend Shared Sub Unbind(connection As LdapConnection)
            Try
                connection.SendRequest(New LdapUnbindRequest(Nothing), Nothing)
            Finally
                SpinWait.SpinUntil(Function() Not connection.Connected)
            End Try
        End Sub

        ''' <summary>Ends with Unbind the entry's last connection if it is still open.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _connection IsNot Nothing AndAlso _connection.Connected Then Unbind(_connection)
            _connection = Nothing
        End Sub
    End Class

    ''' <summary>Searches below an entry's DN with its account.</summary>
    Public Class DirectorySearcher
        Implements IDisposable

        Private ReadOnly _searchRoot As DirectoryEntry

        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree

        Public Sub New(searchRoot As DirectoryEntry)
            _searchRoot = searchRoot
        End Sub

        ''' <summary>The first entry that matches the filter, or Nothing.</summary>
        Public Function FindOne() As SearchResult
            Dim connection As LdapConnection = _searchRoot.Bind()
            Try
                Dim results As LdapSearchResults = connection.Search(_searchRoot.BaseDn, CInt(SearchScope), Filter, Nothing, False)
                If Not results.hasMore() Then Return Nothing
                Dim found As LdapEntry = results.next()
                Return New SearchResult("LDAP://" & _searchRoot.Server & "/" & found.DN, found.getAttributeSet())
            Finally
                DirectoryEntry.Unbind(connection)
            End Try
        End Function

        ''' <summary>FindOne ends its own connection, and the search root is the caller's to dispose.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An entry found: its LDAP path and its attributes.</summary>
    Public Class SearchResult
        Public ReadOnly Property Path As String
        Public ReadOnly Property Properties As ResultPropertyCollection = New ResultPropertyCollection()

        Friend Sub New(path As String, attributes As LdapAttributeSet)
            Me.Path = path
            For Each attribute As LdapAttribute In attributes
                Properties(attribute.Name) = attribute.StringValueArray
            Next
        End Sub
    End Class

    ''' <summary>The values of a found entry's attributes by attribute name.</summary>
    Public Class ResultPropertyCollection
        Inherits Dictionary(Of String, String())

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Public ReadOnly Property PropertyNames As ICollection
            Get
                Return Keys
            End Get
        End Property
    End Class

End Namespace
