' A Label whose background is one of three colors, chosen at paint time from its highlight state.
' Setting FrameColor stores the base color, derives a darker mouse-over color from it and
' repaints. Mouse-over and search-result highlights each have two flags. The plain auto-properties
' change state without repainting, so the caller must invalidate. The _WithInvalidate properties
' repaint on change. Either flag of a pair turns that highlight on.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class cGradientBox
    Inherits Label

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As IContainer)
        ' Chains to the parameterless constructor, then registers with the designer container so
        ' the container disposes this control along with it.
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    Private Shared ReadOnly ChannelColorDefault As Color = Color.FromArgb(255, 100, 100, 100)
    Private Shared ReadOnly PenOutlineNormal As Pen = New Pen(Color.FromArgb(200, 32, 32, 32), 3)
    Private Shared ReadOnly PenOutlineHighlight As Pen = New Pen(Color.FromArgb(200, 255, 255, 0), 3)

    Public Property Highlighted_MouseOver As Boolean = False
    Public Property Highlighted_SearchResult As Boolean = False

    Private _frameColor As Color = ChannelColorDefault
    Private _frameColorMouseOver As Color
    Private _frameColorSearchResult As Color = Color.White
    Private _colorsInitialized As Boolean = False

    Public Property FrameColor As Color
        Get
            Return Me._frameColor
        End Get
        Set
            ' An unchanged value skips recomputing the mouse-over color and repainting.
            If (Me._frameColor = Value) Then
                Return
            End If

            Me._frameColor = Value
            Me.GenerateMouseOverColor()
            Me.Invalidate()
        End Set
    End Property

    Private Sub InitializeColors()
        Me.GenerateMouseOverColor()
    End Sub

    Private Sub GenerateMouseOverColor()
        ' Slightly darken the frame color to indicate a mouse-over
        Me._frameColorMouseOver = Color.FromArgb(255, Math.Max(0, Me._frameColor.R - 36), Math.Max(0, Me._frameColor.G - 36), Math.Max(0, Me._frameColor.B - 36))

        Me._colorsInitialized = True
    End Sub

    Private Sub EnsureColorsInitialized()

        ' Covers a control whose FrameColor was never set, where the default base color still
        ' needs its mouse-over color derived before the first paint.
        If (Me._colorsInitialized) Then
            Return
        End If

        Me.GenerateMouseOverColor()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' AutoSize is forced off on every paint so the box keeps its assigned size rather than
        ' shrinking to its text.
        Me.AutoSize = False

        Me.EnsureColorsInitialized()

        ' Set background color based on mouse-over and search-result states
        Dim newBackColor As Color

        ' Mouse-over takes priority over search result, and the base color is used only when
        ' neither highlight is on.
        If (Me.Highlighted_MouseOver OrElse Me._highlightedMouseOver) Then
            newBackColor = Me._frameColorMouseOver
        ElseIf (Me.Highlighted_SearchResult OrElse Me._highlightedSearchResult) Then
            newBackColor = Me._frameColorSearchResult
        Else
            newBackColor = Me._frameColor
        End If

        ' BackColor is assigned only on change, since setting it invalidates the control and would
        ' otherwise trigger another paint.
        If (Me.BackColor <> newBackColor) Then
            Me.BackColor = newBackColor
        End If

        MyBase.OnPaint(e)
    End Sub

#Region "Invalidation handled by control"
    ' Toggling these properties automatically invalidates the control and causes it to be redrawn
    Public Property Highlighted_MouseOver_WithInvalidate As Boolean
        Get
            Return Me._highlightedMouseOver
        End Get
        Set
            If (Me._highlightedMouseOver = Value) Then
                Return
            End If

            Me._highlightedMouseOver = Value
            Me.Invalidate()
        End Set
    End Property
    Private _highlightedMouseOver As Boolean = False

    Public Property Highlighted_SearchResult_WithInvalidate As Boolean
        Get
            Return Me._highlightedSearchResult
        End Get
        Set
            If (Me._highlightedSearchResult = Value) Then
                Return
            End If

            Me._highlightedSearchResult = Value
            Me.Invalidate()
        End Set
    End Property
    Private _highlightedSearchResult As Boolean = False
#End Region

    Private Sub cGradientBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

    End Sub
End Class
