' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray (the VB6 compatibility
' library, not on this machine): a control array of text boxes addressed by index.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class TextBoxArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly boxes As New Dictionary(Of Short, TextBox)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal box As TextBox, ByVal index As Short)
            boxes(index) = box
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Short) As TextBox
            Get
                Return boxes(index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
