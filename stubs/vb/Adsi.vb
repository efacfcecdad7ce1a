' Stand-in for ADSI: Windows' ActiveDs library and the LDAP: moniker that GetObject binds
' through (Mono has no monikers). A directory object reads its entry over LDAP, answers any
' attribute late-bound as ADSI does, keeps changes in a property cache and writes them on
' SetInfo. The server is the one the path names, or the setting ADSI_SERVER (host:port) when
' it is set: serverless paths such as LDAP://rootDSE need it.
Imports System.Dynamic
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Novell.Directory.Ldap

Namespace ActiveDs
    Public Interface IADs
        Function [Get](ByVal bstrName As String) As Object
    End Interface
End Namespace

Public Module AdsiMoniker
    ' Found before Microsoft.VisualBasic.Interaction.GetObject, which cannot bind LDAP: paths here.
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase) Then
            Return New AdsObject(PathName)
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

' IADsLargeInteger: a 64-bit directory value split into its signed 32-bit halves.
Public Class AdsLargeInteger
    Public ReadOnly HighPart As Integer
    Public ReadOnly LowPart As Integer

    Public Sub New(ByVal value As Long)
        HighPart = CInt(value >> 32)
        LowPart = BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
    End Sub
End Class

Public Class AdsObject
    Inherits DynamicObject
    Implements ActiveDs.IADs

    Private Const E_ADS_PROPERTY_NOT_FOUND As Integer = &H8000500D
    Private Shared ReadOnly LargeIntegers As String() = {"lastLogonTimestamp", "pwdLastSet", "lastLogon", "accountExpires", "badPasswordTime", "lockoutTime"}
    Private ReadOnly connection As LdapConnection
    Private ReadOnly dn As String
    Private ReadOnly cache As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly changed As New List(Of String)

    Public Sub New(ByVal path As String)
        connection = Connect(path, dn)
        Dim attributes As String() = Nothing
        If String.Equals(dn, "rootDSE", StringComparison.OrdinalIgnoreCase) Then
            dn = ""
            attributes = {"*", "+"}
        End If
        Try
            For Each attribute As LdapAttribute In connection.Read(dn, attributes).getAttributeSet()
                cache(attribute.Name) = New List(Of String)(attribute.StringValueArray)
            Next
        Catch ex As LdapException
            Throw AdsError(ex)
        End Try
    End Sub

    ' Opens an anonymous connection to the server of an LDAP:// path and returns the path's DN.
    Friend Shared Function Connect(ByVal path As String, ByRef dn As String) As LdapConnection
        Dim rest As String = path.Substring("LDAP://".Length)
        Dim server As String = Environment.GetEnvironmentVariable("ADSI_SERVER")
        ' The part before the first slash names the server unless it is part of the DN. Mono's
        ' search results name the DN of a serverless path as their server (ldap://dc=x/cn=y,...).
        Dim slash As Integer = rest.IndexOf("/"c)
        If slash >= 0 AndAlso (Not rest.Substring(0, slash).Contains("=") OrElse Regex.IsMatch(rest.Substring(slash + 1), "^[A-Za-z][\w-]*=")) Then
            If String.IsNullOrEmpty(server) Then server = rest.Substring(0, slash)
            rest = rest.Substring(slash + 1)
        End If
        dn = rest
        If String.IsNullOrEmpty(server) Then server = "localhost"
        Dim hostPort As String() = server.Split(":"c)
        Dim result As New LdapConnection()
        Try
            result.Connect(hostPort(0), If(hostPort.Length > 1, CInt(hostPort(1)), 389))
            result.Bind(Nothing, Nothing)
        Catch ex As LdapException
            Throw AdsError(ex)
        End Try
        Return result
    End Function

    Friend Shared Function AdsError(ByVal ex As LdapException) As COMException
        Select Case ex.ResultCode
            Case LdapException.INSUFFICIENT_ACCESS_RIGHTS
                Return New COMException("General access denied error", &H80070005)
            Case LdapException.NO_SUCH_OBJECT
                Return New COMException("There is no such object on the server.", &H80072030)
            Case LdapException.CONNECT_ERROR
                Return New COMException("The server is not operational.", &H8007203A)
            Case Else
                Return New COMException(ex.LdapErrorMessage & " " & ex.Message, &H80004005)
        End Select
    End Function

    Private Function HasValue(ByVal name As String) As Boolean
        Return cache.ContainsKey(name) AndAlso cache(name).Count > 0
    End Function

    Private Function Values(ByVal name As String) As List(Of String)
        If Not HasValue(name) Then Throw New COMException("The directory property cannot be found in the cache.", E_ADS_PROPERTY_NOT_FOUND)
        Return cache(name)
    End Function

    Private Function Convert(ByVal name As String, ByVal value As String) As Object
        If Array.Exists(LargeIntegers, Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)) Then
            Return New AdsLargeInteger(CLng(value))
        End If
        Return value
    End Function

    Public Function [Get](ByVal name As String) As Object Implements ActiveDs.IADs.Get
        Dim list As List(Of String) = Values(name)
        If list.Count = 1 Then Return Convert(name, list(0))
        Return GetEx(name)
    End Function

    Public Function GetEx(ByVal name As String) As Object()
        Return Values(name).ConvertAll(Function(v) Convert(name, v)).ToArray()
    End Function

    ' The password's last change, in local time, from pwdLastSet (IADsUser.PasswordLastChanged).
    Public ReadOnly Property PasswordLastChanged As Object
        Get
            If Not HasValue("pwdLastSet") Then Return Nothing
            Return Date.FromFileTime(CLng(cache("pwdLastSet")(0)))
        End Get
    End Property

    Public Sub Put(ByVal name As String, ByVal value As Object)
        PutEx(2, name, New Object() {value})
    End Sub

    ' Control codes: 1 clears the attribute, 2 replaces its values, 3 appends values it lacks.
    Public Sub PutEx(ByVal code As Integer, ByVal name As String, ByVal value As Object)
        Dim list As New List(Of String)
        If code = 3 AndAlso cache.ContainsKey(name) Then list.AddRange(cache(name))
        If code <> 1 Then
            For Each item As Object In CType(value, IEnumerable)
                If Not list.Contains(CStr(item)) Then list.Add(CStr(item))
            Next
        End If
        cache(name) = list
        If Not changed.Contains(name) Then changed.Add(name)
    End Sub

    Public Sub SetInfo()
        If changed.Count = 0 Then Return
        Dim mods As LdapModification() = changed.ConvertAll(Function(name) New LdapModification(LdapModification.REPLACE, New LdapAttribute(name, cache(name).ToArray()))).ToArray()
        changed.Clear()
        Try
            connection.Modify(dn, mods)
        Catch ex As LdapException
            Throw AdsError(ex)
        End Try
    End Sub

    ' A property read of an attribute with no value raises, as Get does.
    Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
        result = [Get](binder.Name)
        Return True
    End Function

    Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
        Put(binder.Name, value)
        Return True
    End Function
End Class
