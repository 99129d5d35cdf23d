''' <summary>
''' Returns the array's first element, or T's default when it is empty; Nothing throws
''' ArgumentNullException.
''' </summary>
Module ArrayHelper
    Friend Function FirstElementOrDefault(Of T)(ByVal items As T()) As T
        If items Is Nothing Then
            Throw New ArgumentNullException()
        End If
        If items.Length = 0 Then
            Return Nothing
        End If
        Return items(0)
    End Function
End Module
