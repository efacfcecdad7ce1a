' Stand-in for the Cjwdev.ActiveDirectory tree control (a commercial library, not served): a
' TreeView that loads the directory objects under a path on a background thread, then fills
' itself and raises LoadCompleted on the UI thread. It reads the directory through the ADSI
' stand-in's connection, so ADSI_SERVER applies to it too.
Imports Novell.Directory.Ldap

Namespace Cjwdev.ActiveDirectory
    Public Enum AdObjectTypes
        Domain
        Container
        OrganizationalUnit
        User
        Group
        Computer
        Other
    End Enum

    Public Class AdTreeNode
        Inherits TreeNode

        Public Property AdObjectType As AdObjectTypes
        Public Property DistinguishedName As String
    End Class

    Public Class AdTreeViewLoadCompletedEventArgs
        Inherits EventArgs
    End Class

    Public Class AdTreeView
        Inherits TreeView

        ' Image list keys of the form's ImageList1, by object type.
        Private Shared ReadOnly ImageKeys As String() = {"RootImage", "ContainerImage", "OrgImage", "UserImage", "GroupImage", "ComputerImage", "ContainerImage"}

        Public Property AuthUsername As String
        Public Property AuthPassword As String
        Public Property ExpandGroups As Boolean
        Public Property LoadOnDemand As Boolean

        Public Event LoadCompleted(ByVal sender As Object, ByVal e As AdTreeViewLoadCompletedEventArgs)

        Public Shadows Property SelectedNode As AdTreeNode
            Get
                Return CType(MyBase.SelectedNode, AdTreeNode)
            End Get
            Set(ByVal value As AdTreeNode)
                MyBase.SelectedNode = value
            End Set
        End Property

        Public Sub LoadDirectoryObjectsAsync(ByVal path As String)
            If Not IsHandleCreated Then CreateHandle() ' BeginInvoke from the worker needs it.
            Dim worker As New Threading.Thread(Sub()
                                                    Dim dn As String = Nothing
                                                    Dim connection As LdapConnection = AdsObject.Connect(path, dn)
                                                    Dim root As AdTreeNode = LoadNode(connection, connection.Read(dn, {"objectClass", "name"}))
                                                    connection.Disconnect()
                                                    BeginInvoke(New MethodInvoker(Sub()
                                                                                      Nodes.Clear()
                                                                                      Nodes.Add(root)
                                                                                      root.Expand()
                                                                                      RaiseEvent LoadCompleted(Me, New AdTreeViewLoadCompletedEventArgs())
                                                                                  End Sub))
                                                End Sub)
            worker.IsBackground = True
            worker.Start()
        End Sub

        Private Function LoadNode(ByVal connection As LdapConnection, ByVal entry As LdapEntry) As AdTreeNode
            Dim node As New AdTreeNode With {.DistinguishedName = entry.DN, .AdObjectType = ObjectTypeOf(entry)}
            node.Text = entry.DN.Split(","c)(0).Substring(entry.DN.IndexOf("="c) + 1)
            node.ImageKey = ImageKeys(node.AdObjectType)
            node.SelectedImageKey = node.ImageKey
            Dim children As LdapSearchResults = connection.Search(entry.DN, LdapConnection.SCOPE_ONE, "(objectClass=*)", {"objectClass"}, False)
            While children.hasMore()
                node.Nodes.Add(LoadNode(connection, children.next()))
            End While
            Return node
        End Function

        Private Shared Function ObjectTypeOf(ByVal entry As LdapEntry) As AdObjectTypes
            Dim classes As String() = entry.getAttribute("objectClass").StringValueArray
            Dim has As Func(Of String, Boolean) = Function(name) Array.Exists(classes, Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
            If has("domain") OrElse has("domainDNS") Then Return AdObjectTypes.Domain
            If has("organizationalUnit") Then Return AdObjectTypes.OrganizationalUnit
            If has("computer") Then Return AdObjectTypes.Computer
            If has("user") Then Return AdObjectTypes.User
            If has("group") Then Return AdObjectTypes.Group
            If has("container") Then Return AdObjectTypes.Container
            Return AdObjectTypes.Other
        End Function
    End Class
End Namespace
