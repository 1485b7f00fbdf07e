Imports System.Text
Imports System.Runtime.InteropServices

Module IniUtils
    ''' <summary>
    ''' The profile APIs look up a bare file name like this in the Windows directory, not the
    ''' program's folder, unless a full path is assigned.
    ''' </summary>
    Public IniPath As String = "config.ini"

    ''' <summary>
    ''' The buffer comes back as key=value entries separated by null characters, and the return
    ''' value counts characters, truncated to fit nSize.
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True, CharSet:=CharSet.Unicode, EntryPoint:="GetPrivateProfileSection")>
    Private Function GetPrivateProfileSection(ByVal lpAppName As String,
      ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer,
      ByVal lpFileName As String) As Integer
    End Function

    <DllImport("kernel32", SetLastError:=True, CharSet:=CharSet.Unicode, EntryPoint:="WritePrivateProfileString")>
    Private Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
    End Function

    Private Sub DeleteKey(ByVal section As String, ByVal key As String)
        ' Passing Nothing as the value makes the API remove the key from the section rather than
        ' write an empty string.
        WritePrivateProfileString(section, key, Nothing, IniPath)
    End Sub
End Module
