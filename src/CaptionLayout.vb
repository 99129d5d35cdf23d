''' <summary>
''' Computes the bounds of the parts of a custom title bar.
''' </summary>
Friend NotInheritable Class CaptionLayout
    ''' <summary>
    ''' The form whose native window and client rectangles, size, text, font and caption flags drive
    ''' every computed bound.
    ''' </summary>
    Private _form As Form
    ''' <summary>
    ''' Called once per ComputeLayout with the default bounds; any bounds it changes in the event
    ''' args replace the defaults.
    ''' </summary>
    Private _handler As ActionHandler
    Private _borderWidth As Integer
    Private _clientBounds As Rectangle
    Private _captionBounds As Rectangle
    Private _closeBounds As Rectangle
    Private _maximizeBounds As Rectangle
    Private _minimizeBounds As Rectangle
    Private _iconBounds As Rectangle
    Private _titleBounds As Rectangle

    Public Sub New(ByVal form As Form, ByVal handler As ActionHandler)
        Me._form = form
        Me._handler = handler
    End Sub

    ''' <summary>
    ''' This and the other bound accessors return the values stored by the last ComputeLayout, and
    ''' empty or zero values before the first call.
    ''' </summary>
    Public Function BorderWidth() As Integer
        Return Me._borderWidth
    End Function

    Public Function CaptionBounds() As Rectangle
        Return Me._captionBounds
    End Function

    Public Function ClientBounds() As Rectangle
        Return Me._clientBounds
    End Function

    Public Function CloseBounds() As Rectangle
        Return Me._closeBounds
    End Function

    Public Function MaximizeBounds() As Rectangle
        Return Me._maximizeBounds
    End Function

    Public Function MinimizeBounds() As Rectangle
        Return Me._minimizeBounds
    End Function

    Public Function IconBounds() As Rectangle
        Return Me._iconBounds
    End Function

    Public Function TitleBounds() As Rectangle
        Return Me._titleBounds
    End Function

    Public Function ShowsIcon() As Boolean
        Return Me.HasIcon()
    End Function

    Public Function ShowsMinMaxButtons() As Boolean
        Return Me.HasMinMaxButtons()
    End Function

    Public Function ShowsControlBox() As Boolean
        Return Me._form.ControlBox
    End Function

    ''' <summary>
    ''' Reads the form's native window and client rectangles, so it needs the form's handle; call it
    ''' again whenever size, text, font or border style change.
    ''' </summary>
    Public Sub ComputeLayout()
        Dim layoutArgs As ItemLayoutEventArgs
        Dim windowRect As NativeMethods.NativeRect
        Dim titleHeight As Integer
        Dim clientRect As NativeMethods.NativeRect

        clientRect = New NativeMethods.NativeRect()
        NativeMethods.GetClientRect(Me._form.Handle, clientRect)
        windowRect = New NativeMethods.NativeRect()
        NativeMethods.GetWindowRect(Me._form.Handle, windowRect)

        ' Half of the frame width. Example: window 816 wide and client 800 wide gives 8.
        Me._borderWidth = (windowRect.Right - windowRect.Left - clientRect.Right) \ 2
        ' Example: window 639 high, client 600 high and border width 8 gives a title height of 31.
        titleHeight = windowRect.Bottom - windowRect.Top - clientRect.Bottom - Me._borderWidth

        ' Inset by the border on three sides. Example: form 816 wide, border 8 and title height 31
        ' gives Rectangle(8, 8, 800, 23).
        Me._captionBounds = New Rectangle(Me._borderWidth, Me._borderWidth, Me._form.Width - Me._borderWidth * 2, titleHeight - Me._borderWidth)
        ' The client area starts directly below the title, with the form's client size.
        Me._clientBounds = New Rectangle(Me._borderWidth, titleHeight, Me._form.ClientSize.Width, Me._form.ClientSize.Height)

        ' Caption buttons, from right to left.
        Dim buttonSize As New Size(Me._captionBounds.Height - 4, Me._captionBounds.Height - 6)
        ' Buttons are 4 px narrower and 6 px shorter than the caption, 2 px apart. Example:
        ' caption (8, 8, 800, 23) gives 19 by 17 buttons, close at X 789 and Y 10, maximize at 768
        ' and minimize at 747. All three are placed even when a button is not shown.
        Me._closeBounds = New Rectangle(Me._captionBounds.Right - buttonSize.Width, Me._captionBounds.Y + 2, buttonSize.Width, buttonSize.Height)
        Me._maximizeBounds = Me._closeBounds
        Me._maximizeBounds.X -= buttonSize.Width + 2
        Me._minimizeBounds = Me._maximizeBounds
        Me._minimizeBounds.X -= buttonSize.Width + 2

        Dim iconSize As Size = SystemInformation.SmallIconSize
        ' Vertically centered on the caption. Example: caption Y 8 and height 23 with a 16 by 16
        ' icon gives Y 8 + (11 - 8) = 11.
        Me._iconBounds = New Rectangle(Me._captionBounds.X + 4, Me._captionBounds.Y + (Me._captionBounds.Height \ 2 - iconSize.Height \ 2), iconSize.Width, iconSize.Height)

        ' The title X stays unset so the handler can place it.
        Dim textSize As Size = TextRenderer.MeasureText(Me._form.Text, Me._form.Font)
        ' X of -32768 marks the title as unplaced; the automatic placement below runs only if the
        ' handler leaves it there.
        Me._titleBounds = New Rectangle(-32768, Me._captionBounds.Y + (Me._captionBounds.Height \ 2 - textSize.Height \ 2), textSize.Width, textSize.Height)

        layoutArgs = New ItemLayoutEventArgs(Me._borderWidth, Me._captionBounds, Me._closeBounds, Me._maximizeBounds, Me._minimizeBounds, Me._iconBounds, Me._titleBounds)
        ' The caption and border width are passed but not read back; only the button, icon and
        ' title bounds can be replaced.
        Me._handler.Invoke(layoutArgs)
        Me._closeBounds = layoutArgs.CloseBounds()
        Me._maximizeBounds = layoutArgs.MaximizeBounds()
        Me._minimizeBounds = layoutArgs.MinimizeBounds()
        Me._iconBounds = layoutArgs.IconBounds()
        Me._titleBounds = layoutArgs.TextBounds()

        ' The handler chose an X, so it is kept as is.
        If Me._titleBounds.X <> -32768 Then
            Return
        End If

        ' Right to left: the title ends at the left edge of the leftmost shown button, the
        ' minimize button when min/max buttons are shown, otherwise close.
        If Me._form.RightToLeft = RightToLeft.Yes Then
            If Me.HasMinMaxButtons() Then
                Me._titleBounds.X = Me._minimizeBounds.X - Me._titleBounds.Width
                Return
            End If

            Me._titleBounds.X = Me._closeBounds.X - Me._titleBounds.Width
            Return
        End If

        ' Left to right: the title starts 2 px after the icon, or at the caption's left edge when
        ' no icon is shown.
        If Me.HasIcon() Then
            Me._titleBounds.X = Me._iconBounds.Right + 2
            Return
        End If

        Me._titleBounds.X = Me._captionBounds.X
    End Sub

    Private Function HasIcon() As Boolean
        ' Tool windows never show the icon, and neither does a form without a control box or with
        ' ShowIcon off.
        If Not Me._form.ControlBox OrElse _
            Not Me._form.ShowIcon OrElse _
            Me._form.FormBorderStyle = FormBorderStyle.FixedToolWindow OrElse _
            Me._form.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            Return False
        End If

        Return True
    End Function

    Private Function HasMinMaxButtons() As Boolean
        If Not Me._form.ControlBox Then
            Return False
        End If

        ' Hidden only when both boxes are off; one of them is enough to keep the pair.
        If Not Me._form.MinimizeBox AndAlso Not Me._form.MaximizeBox Then
            Return False
        End If

        If Me._form.FormBorderStyle = FormBorderStyle.FixedToolWindow OrElse _
            Me._form.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            Return False
        End If

        Return True
    End Function
End Class
