' Holds the installed artifact's URL, ETag, UTC install time and last error, and maps each
' property to a snake_case JSON name for System.Text.Json.
Imports System.Text.Json.Serialization

''' <summary>
''' State of the installed artifact.
''' </summary>
Public NotInheritable Class ArtifactInfo
    <JsonPropertyName("artifact_url")>
    Public Property ArtifactUrl As String

    <JsonPropertyName("artifact_etag")>
    Public Property ArtifactEtag As String

    <JsonPropertyName("installed_at_utc")>
    Public Property InstalledAtUtc As DateTimeOffset?

    <JsonPropertyName("last_error")>
    Public Property LastError As String
End Class
