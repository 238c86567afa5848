Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Adds and removes the registry entries under HKCR\CLSID\{ClassId} that let a COM host (VB6) treat
''' a registered class as an ActiveX control: Control, MiscStatus, TypeLib, Version and
''' ToolboxBitmap32. A failure is raised as ComRegistrationException.
''' </summary>
Friend Module ComRegistration

    ' OLEMISC_RECOMPOSEONRESIZE Or OLEMISC_INSIDEOUT Or OLEMISC_ACTIVATEWHENVISIBLE Or
    ' OLEMISC_SETCLIENTSITEFIRST
    Private Const MiscStatusContent As Integer = &H1 Or &H80 Or &H100 Or &H20000
    Private ReadOnly ControlKeys() As String = {"Control", "MiscStatus", "TypeLib", "Version", "ToolboxBitmap32"}

    Public Sub RegisterControl(ByVal t As Type)
        Try
            Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & t.GUID.ToString("B"))
                key.CreateSubKey("Control").Close()
                Using misc As RegistryKey = key.CreateSubKey("MiscStatus")
                    misc.SetValue("", "0")
                    misc.CreateSubKey("1").SetValue("", MiscStatusContent.ToString())
                End Using
                ' The type library's ID is the assembly's Guid attribute, as in GetTypeLibGuidForAssembly
                ' (which Mono lacks).
                Dim g As GuidAttribute = Attribute.GetCustomAttribute(t.Assembly, GetType(GuidAttribute))
                key.CreateSubKey("TypeLib").SetValue("", New Guid(g.Value).ToString("B"))
                Dim v As Version = t.Assembly.GetName().Version
                key.CreateSubKey("Version").SetValue("", v.Major & "." & v.Minor)
                ' The module path and the resource ID of the control's toolbox bitmap.
                key.CreateSubKey("ToolboxBitmap32").SetValue("", t.Assembly.Location & ", 101")
            End Using
        Catch ex As Exception
            Throw New ComRegistrationException("Could not register " & t.FullName & " as an ActiveX control.", ex)
        End Try
    End Sub

    Public Sub UnregisterControl(ByVal t As Type)
        Try
            Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & t.GUID.ToString("B"), True)
                If key Is Nothing Then Return
                For Each strName As String In ControlKeys
                    key.DeleteSubKeyTree(strName, False)
                Next
            End Using
        Catch ex As Exception
            Throw New ComRegistrationException("Could not unregister " & t.FullName & " as an ActiveX control.", ex)
        End Try
    End Sub

End Module
