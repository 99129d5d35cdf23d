Imports System.ComponentModel

''' <summary>
''' Base for progress bars that paint themselves. Value runs from 0 to 100, and PaintFill is
''' handed the part of the bar that Value fills, from the left edge.
''' </summary>
Friend MustInherit Class ProgressBarBase
    Inherits Control

    Private _value As Integer

    Public MustOverride Sub PaintFill(ByVal e As ProgressPaintEventArgs)

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.Selectable, False)
    End Sub

    ''' <summary>
    ''' Values outside 0 to 100 are clamped into that range.
    ''' </summary>
    <DefaultValue(0)>
    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = Math.Clamp(value, 0, 100)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Sealed so subclasses paint only through PaintFill, which must cover the whole client area
    ''' given as the clip. For example, a bar 200 pixels wide at 50 has a fill 100 pixels wide.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim fill As New Rectangle(0, 0, Width * _value \ 100, Height)
        PaintFill(New ProgressPaintEventArgs(e.Graphics, fill, ClientRectangle))
    End Sub
End Class
