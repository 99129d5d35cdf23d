''' <summary>
''' Look of a painted part.
''' </summary>
Public Enum ItemState
    Normal
    Hover
    Pressed
End Enum

''' <summary>
''' The part of a numeric up-down under the pointer.
''' </summary>
Friend Enum HotPart
    None
    Up
    Down
End Enum

''' <summary>
''' The caption button under the pointer. None means no button.
''' </summary>
Friend Enum CaptionButton
    None
    Close
    Maximize
    Minimize
End Enum

''' <summary>
''' Glyphs drawn on the caption buttons.
''' </summary>
Friend Enum CaptionGlyph
    Minimize
    Maximize
    Restore
    Close
End Enum

''' <summary>
''' Corners of a rectangle. 0 means no corner.
''' </summary>
<Flags>
Friend Enum CornerFlags
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = TopLeft Or TopRight Or BottomLeft Or BottomRight
End Enum
