''' <summary>
''' Two TreeNode subclasses let a tree view tell a surface entry from a section entry. Each class
''' reports a fixed NodeType, and only the section node carries the input and output rectangles of
''' its section.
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
    Sub New()
        MyBase.New()
    End Sub
End Class

''' <summary>
''' This class declares its own NodeType enum with the same values as the surface node's enum. The
''' two enums are separate types, so comparing node types across the two classes has to go through
''' the integer values.
''' </summary>
Public Class cls3DSectionTreeNode
    Inherits TreeNode
    Public Enum NodeType
        SurfaceNode = 1
        SectionNode = 2
    End Enum
    Private myInRect As Rectangle
    Private myOutRect As Rectangle
    Public ReadOnly Property GetNodeType() As NodeType
        Get
            Return NodeType.SectionNode
        End Get
    End Property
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
    Sub New()
        MyBase.New()
    End Sub
End Class
