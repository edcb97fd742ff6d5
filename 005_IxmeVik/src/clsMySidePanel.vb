' A Panel that stores a shrunk width and an expanded width as properties editable in the designer;
' setting either one triggers a repaint.
Imports System.ComponentModel

Public Class clsMySidePanel
    Inherits System.Windows.Forms.Panel

    Private _ShrunkWidth As Integer = 16
    ''' <summary>
    ''' These attributes list the property in the designer's Appearance category with this
    ''' description.
    ''' </summary>
    <Category("Appearance"),
    Description("Width of panel when shrunk"),
    Browsable(True)>
    Public Property ShrunkWidth() As Integer
        Get
            Return _ShrunkWidth
        End Get
        Set(ByVal value As Integer)
            _ShrunkWidth = value
            ' Update repaints only regions already invalidated. It does not change the panel's
            ' Width, which stays as it is until other code resizes the panel.
            Me.Update()
        End Set
    End Property

    Private _ExpandedWidth As Integer = 200
    <Category("Appearance"),
    Description("Width of panel when expanded"),
    Browsable(True)>
    Public Property ExpandedWidth() As Integer
        Get
            Return _ExpandedWidth
        End Get
        Set(ByVal value As Integer)
            _ExpandedWidth = value
            Me.Update()
        End Set
    End Property

End Class
