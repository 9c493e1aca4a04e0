''' <summary>
''' Reads an INI file into memory and writes it back with Save to OutputFilename. Sections and
''' keys match regardless of case, as in Windows INI files.
''' </summary>
Public Class IniFileReader
    ''' <summary>
    ''' Sections map to their keys, and both levels compare names with OrdinalIgnoreCase, so
    ''' "[Options]" and "[OPTIONS]" fill one section and a repeated key keeps only its last value.
    ''' </summary>
    Private m_Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Public OutputFilename As String

    Public Sub New(ByVal sFile As String)
        Dim sSection As String = ""
        OutputFilename = sFile
        ' A missing file leaves every lookup at its default but keeps OutputFilename, so a later
        ' Save creates the file.
        If Not IO.File.Exists(sFile) Then Exit Sub
        For Each sLine As String In IO.File.ReadAllLines(sFile)
            sLine = sLine.Trim
            ' Pairs that come before any header are stored under the section named by the empty
            ' string.
            If sLine.StartsWith("[") And sLine.EndsWith("]") Then
                sSection = sLine.Substring(1, sLine.Length - 2)
            ElseIf sLine.IndexOf("=") > 0 Then
                SetIniValue(sSection, sLine.Substring(0, sLine.IndexOf("=")).Trim, sLine.Substring(sLine.IndexOf("=") + 1).Trim)
            End If
        Next
    End Sub

    Public Function GetIniValue(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
        If m_Sections.ContainsKey(sSection) AndAlso m_Sections(sSection).ContainsKey(sKey) Then Return m_Sections(sSection)(sKey)
        Return sDefault
    End Function

    Public Sub SetIniValue(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        If Not m_Sections.ContainsKey(sSection) Then m_Sections.Add(sSection, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
        m_Sections(sSection)(sKey) = sValue
    End Sub

    Public Sub Save()
        ' Save rewrites the whole file from memory, so comments and skipped lines of the file that
        ' was read are not written back.
        Dim sw As New IO.StreamWriter(OutputFilename)
        For Each sSection As String In m_Sections.Keys
            sw.WriteLine("[" & sSection & "]")
            For Each sKey As String In m_Sections(sSection).Keys
                sw.WriteLine(sKey & "=" & m_Sections(sSection)(sKey))
            Next
        Next
        sw.Close()
    End Sub
End Class
