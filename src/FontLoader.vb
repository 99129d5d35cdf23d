Imports System.Runtime.InteropServices

Friend NotInheritable Class FontLoader

    Private Shared fontCollection As Drawing.Text.PrivateFontCollection

    Private Shared Function GetFontCollection() As Drawing.Text.PrivateFontCollection
        If fontCollection Is Nothing Then
            fontCollection = New Drawing.Text.PrivateFontCollection()
        End If
        Return fontCollection
    End Function

    ''' <summary>
    ''' Load a font (*.ttf) from file.
    ''' </summary>
    ''' <param name="name">Font name.</param>
    ''' <param name="path">Path to font.</param>
    Public Shared Sub RegisterFontFile(ByVal name As String, ByVal path As String)
        If FontLoader.FindFontFamily(name) Is Nothing Then
            FontLoader.RegisterFontBytes(name, IO.File.ReadAllBytes(path))
        End If
    End Sub

    ''' <summary>
    ''' Load a font (*.ttf) from memory.
    ''' </summary>
    ''' <param name="name">Font name.</param>
    ''' <param name="data">Font data.</param>
    Public Shared Sub RegisterFontBytes(ByVal name As String, ByVal data As Byte())
        If FontLoader.FindFontFamily(name) Is Nothing Then
            Dim dataPtr As IntPtr = Marshal.AllocCoTaskMem(data.Length)
            If dataPtr = IntPtr.Zero Then
                Throw New Exception(ResourceStrings.GetString(1790375168))
            End If
            Marshal.Copy(data, 0, dataPtr, data.Length)

            Dim numFonts As Integer = 0
            NativeMethods.AddFontMemResourceEx(dataPtr, data.Length, IntPtr.Zero, numFonts)
            FontLoader.GetFontCollection().AddMemoryFont(dataPtr, data.Length)
        End If
    End Sub

    ''' <summary>
    ''' Find a loaded font.
    ''' </summary>
    ''' <param name="name">Font name.</param>
    ''' <returns>Font family.</returns>
    Public Shared Function FindFontFamily(ByVal name As String) As Drawing.FontFamily
        For Each fontFamily As Drawing.FontFamily In FontLoader.GetFontCollection().Families
            If fontFamily.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase) Then
                Return fontFamily
            End If
        Next
        Return Nothing
    End Function

End Class
