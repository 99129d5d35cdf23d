''' <summary>
''' Specifies the information needed to 
''' draw a flat control.
''' </summary>
<System.ComponentModel.EditorBrowsable(
    System.ComponentModel.EditorBrowsableState.Advanced)>
Public NotInheritable Class FlatPaintEventArgs : Inherits EventArgs

    ''' <summary>
    ''' The Graphics object to be used for painting.
    ''' </summary>
    Private _graphics As Graphics

    Private _bodyState As ItemState, _faceState As ItemState, _borderState As ItemState
    Private _hot, _pressed, _checked As Boolean, _borderWidth As Integer
    Private _contentBounds, _glyphBounds, _textBounds, _imageBounds, _focusBounds, _backgroundBounds As Rectangle

    ''' <summary>
    ''' Initializes a new instance of the <see cref="FlatPaintEventArgs"/> class.
    ''' </summary>
    Public Sub New(ByVal graphics As Graphics,
                   ByVal bodyState As ItemState,
                   ByVal faceState As ItemState,
                   ByVal borderState As ItemState,
                   ByVal hot As Boolean,
                   ByVal pressed As Boolean,
                   ByVal isChecked As Boolean,
                   ByVal borderWidth As Integer,
                   ByVal contentBounds As Rectangle,
                   ByVal glyphBounds As Rectangle,
                   ByVal textBounds As Rectangle,
                   ByVal imageBounds As Rectangle,
                   ByVal focusBounds As Rectangle,
                   ByVal backgroundBounds As Rectangle)

        Me._graphics = graphics
        Me._bodyState = bodyState
        Me._faceState = faceState
        Me._borderState = borderState
        Me._hot = hot
        Me._pressed = pressed
        Me._checked = isChecked
        Me._borderWidth = borderWidth
        Me._contentBounds = contentBounds
        Me._glyphBounds = glyphBounds
        Me._textBounds = textBounds
        Me._imageBounds = imageBounds
        Me._focusBounds = focusBounds
        Me._backgroundBounds = backgroundBounds
    End Sub

    ''' <summary>
    ''' Gets the Graphics object.
    ''' </summary>
    ''' <returns>A <see cref="Graphics"/>.</returns>
    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    Public Function GetBodyState() As ItemState
        Return _bodyState
    End Function

    Public Function GetFaceState() As ItemState
        Return _faceState
    End Function

    Public Function GetBorderState() As ItemState
        Return _borderState
    End Function

    Public Function IsHot() As Boolean
        Return _hot
    End Function

    Public Function IsPressed() As Boolean
        Return _pressed
    End Function

    Public Function IsChecked() As Boolean
        Return _checked
    End Function

    Public Function GetBorderWidth() As Integer
        Return _borderWidth
    End Function

    Public Function GetContentBounds() As Rectangle
        Return _contentBounds
    End Function

    Public Function GetGlyphBounds() As Rectangle
        Return _glyphBounds
    End Function

    Public Function GetTextBounds() As Rectangle
        Return _textBounds
    End Function

    ''' <summary>
    ''' Gets the Imaged Rectangle.
    ''' </summary>
    ''' <returns>A <see cref="Rectangle"/> that Hold the Image 
    ''' Bounds.</returns>
    Public Function GetImageBounds() As Rectangle
        Return _imageBounds
    End Function

    Public Function GetFocusBounds() As Rectangle
        Return _focusBounds
    End Function

    Public Function GetBackgroundBounds() As Rectangle
        Return _backgroundBounds
    End Function

    ''' <summary>
    ''' Gets the Text Rendering format.
    ''' </summary>
    ''' <returns>Returns default rendering format for the control.</returns>
    Public Function GetTextFormat() As TextFormatFlags
        Return TextFormatFlags.PreserveGraphicsTranslateTransform
    End Function

End Class
