Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Writes and removes the registry keys that mark a COM class as an ActiveX control, under
''' HKEY_CLASSES_ROOT\CLSID\{guid}.
''' </summary>
Friend Module ComRegistration

    ''' <summary>
    ''' Format "B" gives the GUID in braces, the form that CLSID subkey names take.
    ''' </summary>
    Private Function ClassKeyName(ByVal t As Type) As String
        Return "CLSID\" & t.GUID.ToString("B")
    End Function

    Friend Sub RegisterControl(ByVal t As Type)
        ' The type library id comes from the assembly's GuidAttribute. An assembly without one
        ' leaves typeLibId Nothing, and reading its Value then fails.
        Dim typeLibId As GuidAttribute = CType(Attribute.GetCustomAttribute(t.Assembly, GetType(GuidAttribute)), GuidAttribute)
        Dim version As Version = t.Assembly.GetName().Version
        ' CreateSubKey opens a key that already exists, so registering again overwrites the same
        ' values.
        Using classKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKeyName(t))
            classKey.CreateSubKey("Control").Close()
            Using subKey As RegistryKey = classKey.CreateSubKey("MiscStatus")
                subKey.SetValue("", "131457")
            End Using
            Using subKey As RegistryKey = classKey.CreateSubKey("TypeLib")
                subKey.SetValue("", New Guid(typeLibId.Value).ToString("B"))
            End Using
            Using subKey As RegistryKey = classKey.CreateSubKey("Version")
                subKey.SetValue("", version.Major & "." & version.Minor)
            End Using
        End Using
    End Sub

    Friend Sub UnregisterControl(ByVal t As Type)
        Using classKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClassKeyName(t), True)
            If classKey Is Nothing Then Exit Sub
            For Each name As String In {"Control", "MiscStatus", "TypeLib", "Version"}
                ' False makes a missing subkey no error, so a partly registered class is still
                ' cleared; the CLSID key itself remains.
                classKey.DeleteSubKeyTree(name, False)
            Next
        End Using
    End Sub

End Module
