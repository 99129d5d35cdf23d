' Stand-in for the project's hidden string table, which is not part of this repository: each id
' answers with its own digits. No table, no guessed values, nothing decoded.
Imports System.Globalization

Friend NotInheritable Class ResourceStrings
    Public Shared Function GetString(id As Integer) As String
        Return id.ToString(CultureInfo.InvariantCulture)
    End Function
End Class
