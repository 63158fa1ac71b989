Imports System
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices

Module Pathing
    ''' <summary>
    ''' Throws if originalPath is Nothing, since Length is read first.
    ''' </summary>
    Public Function GetUNCPath2(ByVal originalPath As String) As String
        Dim returnValue As String
        Dim sb As New StringBuilder(512)
        ' Buffer length in characters, passed ByRef so the API can rewrite it. Any nonzero result,
        ' such as an unmapped or local drive, falls through to return the path unchanged.
        Dim size As Integer = sb.Capacity

        ' check if the path starts with a drive letter
        If originalPath.Length > 1 AndAlso originalPath.Chars(1) = ":"c Then
            Select Case originalPath.Chars(0)
                Case "a"c To "z"c, "A"c To "Z"c
                    ' get the Drive letter portion of the path e.g. "C:"
                    Dim drive As String = originalPath.Substring(0, 2)

                    ' if the WNetGetConnection was successful...
                    If WNetGetConnection(drive, sb, size) = 0 Then
                        Dim dirInfo As New DirectoryInfo(originalPath)
                        ' Remove the drive path from the original path
                        ' This allows the method to work even when originalPath
                        ' includes a drive letter, e.g. "C:\Folder"
                        Dim remainingPath As String = Path.GetFullPath(originalPath).Substring(drive.Length)
                        ' Get UNC name
                        returnValue = sb.ToString().Trim() & remainingPath
                        ' Example: "Z:\Docs\a.txt" with Z mapped to "\\srv\share" gives
                        ' "\\srv\share\Docs\a.txt".
                        GoTo JumpHere
                    End If
            End Select
        End If

        returnValue = originalPath
JumpHere:
        Return returnValue
    End Function

    <DllImport("mpr.dll", EntryPoint:="WNetGetConnection", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Public Function WNetGetConnection(<MarshalAs(UnmanagedType.LPTStr)> ByVal localName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal remoteName As StringBuilder, ByRef length As Integer) As Integer
    End Function
End Module
