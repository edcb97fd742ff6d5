Imports System.ComponentModel

''' <summary>
''' Panel subclass carrying two designer-visible width settings; the shown code stores them but
''' never applies either one to the panel's own Width.
''' </summary>
Public Class clsMySidePanel
    Inherits Panel

    ''' <summary>
    ''' Default shrunk width of 16 pixels, listed under Appearance in the Properties window.
    ''' </summary>
    Private _ShrunkWidth As Integer = 16
    <Description("Width of panel when shrunk"), Browsable(True), Category("Appearance")> _
    Public Property ShrunkWidth() As Integer
        Get
            Return _ShrunkWidth
        End Get
        Set(ByVal value As Integer)
            ' Stores the width only. Update paints regions that are already invalidated and does
            ' not resize the panel.
            _ShrunkWidth = value
            MyBase.Update()
        End Set
    End Property

    Private _ExpandedWidth As Integer = 200
    <Description("Width of panel when expanded"), Browsable(True), Category("Appearance")> _
    Public Property ExpandedWidth() As Integer
        Get
            Return _ExpandedWidth
        End Get
        Set(ByVal value As Integer)
            ' As with ShrunkWidth, this only stores the value, which defaults to 200, and leaves
            ' the panel's size unchanged.
            _ExpandedWidth = value
            MyBase.Update()
        End Set
    End Property

End Class
