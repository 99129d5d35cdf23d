' Event data for text rendering that holds a Graphics, an ItemState, the overall bounds, separate
' image and text rectangles, and TextFormatFlags. All of them are set once by the constructor and
' read back through getter methods, with no setters. Rectangle is a structure, so each bounds
' getter returns a copy, and changing that copy leaves the stored rectangle unchanged.
Imports System.ComponentModel

<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class TextRenderArgs
    Inherits EventArgs

    Private m_graphics As Graphics
    Private m_state As ItemState
    Private m_bounds As Rectangle
    Private m_imageBounds As Rectangle
    Private m_textBounds As Rectangle
    Private m_flags As TextFormatFlags

    Public Sub New(ByVal g As Graphics, ByVal state As ItemState, ByVal bounds As Rectangle, ByVal imageBounds As Rectangle, ByVal textBounds As Rectangle, ByVal flags As TextFormatFlags)
        m_graphics = g
        m_state = state
        m_bounds = bounds
        Me.m_imageBounds = imageBounds
        Me.m_textBounds = textBounds
        Me.m_flags = flags
    End Sub

    Public Function GetGraphics() As Graphics
        Return m_graphics
    End Function

    Public Function GetState() As ItemState
        Return m_state
    End Function

    Public Function GetImageBounds() As Rectangle
        Return m_imageBounds
    End Function

    Public Function GetTextBounds() As Rectangle
        Return m_textBounds
    End Function

    Public Function GetFormatFlags() As TextFormatFlags
        Return m_flags
    End Function

    Public Function GetBounds() As Rectangle
        Return m_bounds
    End Function
End Class
