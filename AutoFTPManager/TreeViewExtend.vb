Imports System.Runtime.CompilerServices

Namespace AutoFTPManager.TreeViewExtend
    ''' <summary>
    ''' Per-node check boxes for tree views that show CheckBoxes: the ignore and include forms take
    ''' the box away from roots and folders, and their BeforeCheck handlers refuse to check a node
    ''' that has none.
    ''' </summary>
    Public NotInheritable Class TreeViewExtender
        Private Shared ReadOnly m_oNodesWithoutCheckBox As New ConditionalWeakTable(Of TreeNode, Object)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Marks oNode as having no check box.
        ''' </summary>
        Public Shared Sub RemoveCheckBoxFromNode(ByVal oNode As TreeNode)
            If HasCheckBox(oNode) Then m_oNodesWithoutCheckBox.Add(oNode, Nothing)
        End Sub

        ''' <summary>
        ''' False for Nothing and for a node whose check box was removed.
        ''' </summary>
        Public Shared Function HasCheckBox(ByVal oNode As TreeNode) As Boolean
            Dim oValue As Object = Nothing
            If oNode Is Nothing Then Return False
            Return Not m_oNodesWithoutCheckBox.TryGetValue(oNode, oValue)
        End Function
    End Class
End Namespace
