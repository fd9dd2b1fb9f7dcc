' Stands in for WMI's StdRegProv class (root/default), which this machine lacks: the five
' methods that Form1 calls, handed on to Microsoft.Win32.Registry, which Mono keeps in files
' under the folder that MONO_REGISTRY_PATH names. As in WMI, each returns 0 on success and 2
' where the key or value is missing, and then leaves Nothing, WMI's Null, in its ByRef argument.
Public Class StdRegProv

    Const NotFound = 2

    Private Function OpenKey(ByVal hDefKey As Integer, ByVal sSubKeyName As String, Optional ByVal writable As Boolean = False) As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.RegistryKey.OpenBaseKey(hDefKey, Microsoft.Win32.RegistryView.Default).OpenSubKey(sSubKeyName, writable)
    End Function

    Private Function GetValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef value As Object) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName)
            value = If(key Is Nothing, Nothing, key.GetValue(sValueName))
        End Using
        Return If(value Is Nothing, NotFound, 0)
    End Function

    Public Function EnumKey(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByRef sNames As Object) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName)
            sNames = If(key Is Nothing, Nothing, key.GetSubKeyNames())
        End Using
        Return If(sNames Is Nothing, NotFound, 0)
    End Function

    Public Function GetDWORDValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef uValue As Object) As Integer
        Return GetValue(hDefKey, sSubKeyName, sValueName, uValue)
    End Function

    Public Function GetStringValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef sValue As Object) As Integer
        Return GetValue(hDefKey, sSubKeyName, sValueName, sValue)
    End Function

    Public Function SetDWORDValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByVal uValue As Integer) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName, True)
            If key Is Nothing Then Return NotFound
            key.SetValue(sValueName, uValue, Microsoft.Win32.RegistryValueKind.DWord)
        End Using
        Return 0
    End Function

    Public Function DeleteValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName, True)
            If key Is Nothing OrElse key.GetValue(sValueName) Is Nothing Then Return NotFound
            key.DeleteValue(sValueName)
        End Using
        Return 0
    End Function
End Class
