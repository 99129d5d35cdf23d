''' <summary>
''' Stages of an update run, from idle to completion, plus an error state.
''' </summary>
Public Enum UpdatePhase As Integer
    Idle = 0
    Checking = 1
    Downloading = 2
    Verifying = 3
    Extracting = 4
    Applying = 5
    Completed = 6
    [Error] = 7
End Enum
