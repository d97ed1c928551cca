' Stand-in for the Windows profile API (GetPrivateProfileString / WritePrivateProfileString in
' KERNEL32.DLL), which can't be had outside Windows. It reads and writes the same INI files:
' section and key names compare without regard to case, a missing file, section or key gives the
' default, and a Nothing value deletes the key.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text

Public Module PrivateProfile

    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String,
                                            ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer,
                                            ByVal lpFileName As String) As Integer
        Dim strValue As String = If(lpDefault, "")
        Dim lines As List(Of String) = ReadLines(lpFileName)
        Dim intKey As Integer = FindKey(lines, FindSection(lines, lpAppName), lpKeyName)
        If intKey >= 0 Then
            strValue = lines(intKey).Substring(lines(intKey).IndexOf("="c) + 1).Trim()
        End If
        If strValue.Length > nSize - 1 Then strValue = strValue.Substring(0, Math.Max(nSize - 1, 0))
        lpReturnedString.Length = 0
        lpReturnedString.Append(strValue)
        Return strValue.Length
    End Function

    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String,
                                              ByVal lpFileName As String) As Integer
        Try
            Dim lines As List(Of String) = ReadLines(lpFileName)
            Dim intSection As Integer = FindSection(lines, lpAppName)
            Dim intKey As Integer = FindKey(lines, intSection, lpKeyName)
            If lpString Is Nothing Then
                If intKey >= 0 Then lines.RemoveAt(intKey)
            ElseIf intKey >= 0 Then
                lines(intKey) = lpKeyName & "=" & lpString
            Else
                If intSection < 0 Then
                    lines.Add("[" & lpAppName & "]")
                    intSection = lines.Count - 1
                End If
                ' A new key goes after the last line of its section.
                Dim intEnd As Integer = intSection + 1
                While intEnd < lines.Count AndAlso Not lines(intEnd).TrimStart().StartsWith("[")
                    intEnd += 1
                End While
                lines.Insert(intEnd, lpKeyName & "=" & lpString)
            End If
            File.WriteAllLines(lpFileName, lines, New UTF8Encoding(False))
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Function ReadLines(ByVal strFileName As String) As List(Of String)
        If File.Exists(strFileName) Then Return New List(Of String)(File.ReadAllLines(strFileName, Encoding.UTF8))
        Return New List(Of String)()
    End Function

    ' The line of "[name]", or -1.
    Private Function FindSection(ByVal lines As List(Of String), ByVal strSection As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If String.Equals(lines(i).Trim(), "[" & strSection & "]", StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ' The line of "key=value" inside the section that starts at intSection, or -1.
    Private Function FindKey(ByVal lines As List(Of String), ByVal intSection As Integer, ByVal strKey As String) As Integer
        If intSection < 0 Then Return -1
        For i As Integer = intSection + 1 To lines.Count - 1
            Dim strLine As String = lines(i).Trim()
            If strLine.StartsWith("[") Then Exit For
            Dim intEq As Integer = strLine.IndexOf("="c)
            If intEq > 0 AndAlso String.Equals(strLine.Substring(0, intEq).Trim(), strKey, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Module
