''' <summary>
''' Tree node carrying an input and an output rectangle. GetNodeType always returns SectionNode (2);
''' each node class declares its own NodeType enum, so values from the two classes match by number,
''' not by type.
''' </summary>
Public Class cls3DSectionTreeNode
    Inherits TreeNode

    Public Enum NodeType
        SurfaceNode = 1
        SectionNode = 2
    End Enum
    Public ReadOnly Property GetNodeType() As NodeType
        Get
            Return NodeType.SectionNode
        End Get
    End Property

#Region "Data"
    Private myInRect As Rectangle
    Private myOutRect As Rectangle
#End Region

    Public Property InputRectangle() As Rectangle
        Get
            Return myInRect
        End Get
        Set(ByVal value As Rectangle)
            myInRect = value
        End Set
    End Property
    Public Property OutputRectangle() As Rectangle
        Get
            Return myOutRect
        End Get
        Set(ByVal value As Rectangle)
            myOutRect = value
        End Set
    End Property

End Class
