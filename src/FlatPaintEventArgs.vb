''' <summary>
''' Specifies the information needed to 
''' draw a form's caption.
''' </summary>
<System.ComponentModel.EditorBrowsable(
    System.ComponentModel.EditorBrowsableState.Advanced)>
Public NotInheritable Class FlatPaintEventArgs : Inherits EventArgs

    ''' <summary>
    ''' The Graphics object to be used for painting.
    ''' </summary>
    Private _graphics As Graphics

    ''' <summary>
    ''' Per-button states for close, maximize and minimize. They have no setters, so one instance
    ''' describes a single, fixed paint pass.
    ''' </summary>
    Private _closeState As ItemState, _maximizeState As ItemState, _minimizeState As ItemState
    ''' <summary>
    ''' Visibility flags for caption parts, plus the border width. No range is enforced, so zero or
    ''' negative widths pass through as given.
    ''' </summary>
    Private _showsIcon, _showsControlBox, _showsMinMaxButtons As Boolean, _borderWidth As Integer
    ''' <summary>
    ''' Rectangle is a structure, so each field holds its own copy of the bounds passed in, and each
    ''' getter returns another copy. Changing a returned rectangle does not alter these args.
    ''' </summary>
    Private _captionBounds, _closeBounds, _maximizeBounds, _minimizeBounds, _iconBounds, _titleBounds As Rectangle

    ''' <summary>
    ''' Initializes a new instance of the <see cref="FlatPaintEventArgs"/> class.
    ''' </summary>
    Public Sub New(ByVal graphics As Graphics,
                   ByVal closeState As ItemState,
                   ByVal maximizeState As ItemState,
                   ByVal minimizeState As ItemState,
                   ByVal showsIcon As Boolean,
                   ByVal showsControlBox As Boolean,
                   ByVal showsMinMaxButtons As Boolean,
                   ByVal borderWidth As Integer,
                   ByVal captionBounds As Rectangle,
                   ByVal closeBounds As Rectangle,
                   ByVal maximizeBounds As Rectangle,
                   ByVal minimizeBounds As Rectangle,
                   ByVal iconBounds As Rectangle,
                   ByVal titleBounds As Rectangle)

        ' The Graphics is kept by reference and belongs to whoever created the args. These args
        ' never dispose it.
        Me._graphics = graphics
        Me._closeState = closeState
        Me._maximizeState = maximizeState
        Me._minimizeState = minimizeState
        Me._showsIcon = showsIcon
        Me._showsControlBox = showsControlBox
        Me._showsMinMaxButtons = showsMinMaxButtons
        Me._borderWidth = borderWidth
        Me._captionBounds = captionBounds
        Me._closeBounds = closeBounds
        Me._maximizeBounds = maximizeBounds
        Me._minimizeBounds = minimizeBounds
        Me._iconBounds = iconBounds
        Me._titleBounds = titleBounds
    End Sub

    ''' <summary>
    ''' Gets the Graphics object.
    ''' </summary>
    ''' <returns>A <see cref="Graphics"/>.</returns>
    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    Public Function GetCloseState() As ItemState
        Return _closeState
    End Function

    Public Function GetMaximizeState() As ItemState
        Return _maximizeState
    End Function

    Public Function GetMinimizeState() As ItemState
        Return _minimizeState
    End Function

    ''' <summary>
    ''' The flags and the bounds are independent. A bounds getter returns its rectangle whatever the
    ''' matching flag says, so callers need to check the flag before drawing that part.
    ''' </summary>
    Public Function ShowsIcon() As Boolean
        Return _showsIcon
    End Function

    Public Function ShowsControlBox() As Boolean
        Return _showsControlBox
    End Function

    Public Function ShowsMinMaxButtons() As Boolean
        Return _showsMinMaxButtons
    End Function

    Public Function GetBorderWidth() As Integer
        Return _borderWidth
    End Function

    Public Function GetCaptionBounds() As Rectangle
        Return _captionBounds
    End Function

    Public Function GetCloseBounds() As Rectangle
        Return _closeBounds
    End Function

    Public Function GetMaximizeBounds() As Rectangle
        Return _maximizeBounds
    End Function

    ''' <summary>
    ''' Gets the minimize button Rectangle.
    ''' </summary>
    ''' <returns>A <see cref="Rectangle"/> that Hold the minimize button 
    ''' Bounds.</returns>
    Public Function GetMinimizeBounds() As Rectangle
        Return _minimizeBounds
    End Function

    Public Function GetIconBounds() As Rectangle
        Return _iconBounds
    End Function

    Public Function GetTitleBounds() As Rectangle
        Return _titleBounds
    End Function

    ''' <summary>
    ''' Gets the Text Rendering format.
    ''' </summary>
    ''' <returns>Returns default rendering format for the control.</returns>
    Public Function GetTextFormat() As TextFormatFlags
        ' Constant and independent of every field. PreserveGraphicsTranslateTransform makes
        ' TextRenderer honour the Graphics translate transform, so text lands at the same offsets
        ' as GDI+ drawing on a translated Graphics.
        Return TextFormatFlags.PreserveGraphicsTranslateTransform
    End Function

End Class
