''' <summary>
''' Delegate type for callbacks that receive item layout event arguments and return nothing.
''' </summary>
Friend Delegate Sub ActionHandler(e As ItemLayoutEventArgs)
