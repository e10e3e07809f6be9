Option Strict On
Option Explicit On

Imports System

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend NotInheritable Class ResourceStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        ' The manager is created on first use and cached in the shared field for all later calls.
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GalroVia.H264LevelEditor.Resources", GetType(ResourceStrings).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    '''<summary>
    '''  Returns the culture used for all resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Shared Function GetCulture() As Global.System.Globalization.CultureInfo
        ' Nothing means lookups follow the current thread's CurrentUICulture.
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Shared Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        ' This changes the culture for every later lookup through this class, not just the
        ' caller's.
        resourceCulture = value
    End Sub

    '''<summary>
    '''  Looks up the header line of the settings file.
    '''</summary>
    Friend Shared Function GetSettingsFileHeader() As String
        ' FileSettingsProvider expects this text as the first line of the settings file and writes
        ' it back as that line.
        Return GetResourceManager().GetString("Cope", resourceCulture)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetBitmapResource() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject("Icon", resourceCulture)
        ' A resource that exists but is not a Bitmap makes CType throw InvalidCastException.
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up the question asked before a read-only file is made writable.
    '''</summary>
    Friend Shared Function GetReadOnlyQuestion() As String
        Return GetResourceManager().GetString("Description", resourceCulture)
    End Function

    '''<summary>
    '''  Looks up the web site's address.
    '''</summary>
    Friend Shared Function GetWebSiteUrl() As String
        Return GetResourceManager().GetString("WebSiteUrl", resourceCulture)
    End Function
End Class
