''' <summary>
''' Strongly typed accessor for three bitmap resources. GetResourceManager creates one
''' ResourceManager on first use, from a base name and this assembly, and reuses it after that. Each
''' icon getter requests a named object under resourceCulture, which stays Nothing until SetCulture
''' is called, so lookups use the current UI culture until then. The result is cast to Bitmap, and a
''' name with no matching resource yields Nothing.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
Friend Module ToolTipIcons

    Private resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Nothing by default; a value set through SetCulture applies to every later icon lookup.
    ''' </summary>
    Private resourceCulture As Global.System.Globalization.CultureInfo

    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        If resourceMan Is Nothing Then
            resourceMan = New Global.System.Resources.ResourceManager(ResourceStrings.GetString(1790375411), GetType(ToolTipIcons).Assembly)
        End If
        Return resourceMan
    End Function

    Friend Function GetCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    Friend Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Function GetErrorIcon() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(ResourceStrings.GetString(1790375401), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Function GetInfoIcon() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(ResourceStrings.GetString(1790375321), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Function GetWarningIcon() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(ResourceStrings.GetString(1790375304), resourceCulture), System.Drawing.Bitmap)
    End Function
End Module
