''' <summary>
''' Tree node with no extra data whose GetNodeType always returns SurfaceNode (1).
''' </summary>
Public Class cls3DSurfaceTreeNode
    Inherits TreeNode

    Public Enum NodeType
        SurfaceNode = 1
        SectionNode = 2
    End Enum
    Public ReadOnly Property GetNodeType() As NodeType
        Get
            Return NodeType.SurfaceNode
        End Get
    End Property

End Class
