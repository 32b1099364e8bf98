Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Holds the whole text of one INI file in memory and parses sections on demand. SetIniValue
''' changes the text in memory; XmlDoc.Save writes it back.
''' </summary>
Public Class IniFileReader

    Implements IDisposable

    ''' <summary>
    ''' Store the ini file path
    ''' </summary>
    Private _Path As String
    Private _BlockReads As Boolean

    Public ReadOnly Property Path() As String
        Get
            Return Me._Path
        End Get
    End Property

    ''' <summary>
    ''' Nothing until Init runs, and after Dispose. GetSection then throws, because Regex.Match
    ''' rejects a null input.
    ''' </summary>
    Private fileLines As String

    ''' <summary>
    ''' Create a Ini Reader (this class)
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fileName As String)
        'Default settings
        Me.Init(fileName)

    End Sub


    ''' <summary>
    ''' Blank constructor. Must call Init after using this
    ''' constructor before use.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Method the object calls to set up its essential properties
    ''' </summary>
    ''' <param name="fileName">The path/file name of the file</param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal fileName As String)

        Me.fileLines = String.Empty


        'Save the path info
        Me._Path = fileName

        'File exists?
        If Not File.Exists(fileName) Then
            ' Init throws here and does not fall back to an empty file, so callers must catch this
            ' when a settings file may be absent.
            Throw New System.IO.FileNotFoundException("The INI file " & fileName & " was not found.", fileName)
        Else
            'Open the file and read its contents
            Dim filehandle As IO.FileStream = New IO.FileStream(Me._Path,
                                                                FileMode.Open,
                                                                FileAccess.Read,
                                                                FileShare.None)
            Dim s As New System.IO.StreamReader(filehandle)
            Me.fileLines = s.ReadToEnd

            s.Close()
            s.Dispose()
            filehandle.Close()
            filehandle.Dispose()
        End If

    End Sub

    Public Function WriteString(ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Returns an array of string (name & value) for every value in the 
    ''' section of the ini file specified
    ''' </summary>
    ''' <param name="section">in string.  Don't include brackets</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function GetSection(ByVal section As String) As List(Of KeyValuePair(Of String, String))
        ' The section name becomes part of the pattern, so regex metacharacters in it are
        ' interpreted. The body ends at the next "[" anywhere or at end of text, so a value
        ' containing "[" ends the section early.
        Dim sec As String = "\[" & "(" & section.Trim() & ")" & "\](.+?)(\[|\Z)"
        ' Matching is case-sensitive. If a section name appears twice, only the first one is read.
        Dim m As Match = Regex.Match(Me.fileLines, sec, RegexOptions.Singleline)

        If m.Success Then
            'Split the section lines by newline
            Dim sectlines() As String = m.Groups(2).Value.Trim().Split(New Char() {ControlChars.Cr, ControlChars.Lf})

            Dim lst As New List(Of KeyValuePair(Of String, String))

            For Each line As String In sectlines
                ' Lines without "=" are skipped. Only the first "=" splits, so "a=b=c" gives key
                ' "a" and value "b=c".
                Dim delim As Integer = line.IndexOf("=")
                If delim > -1 Then
                    ' Trimming the key and value also removes any line-break characters the split
                    ' leaves behind.
                    lst.Add(New KeyValuePair(Of String, String)(line.Substring(0, delim).Trim(), line.Substring(delim + 1, line.Length - delim - 1).Trim()))
                End If
            Next

            'Return the section
            Return lst
        End If
        'We did not find it, return an empty list
        Return New List(Of KeyValuePair(Of String, String))
    End Function


    ''' <summary>
    ''' The names of all sections, in lower case, as the callers compare them.
    ''' </summary>
    Public Function AllSections() As List(Of String)
        Return Regex.Matches(Me.fileLines, "^\s*\[([^\]\r\n]+)\]", RegexOptions.Multiline).Cast(Of Match)().Select(Function(m) m.Groups(1).Value.Trim().ToLower()).ToList()
    End Function

    ''' <summary>
    ''' The section's name as the file spells it, found whatever its case; the name given when the
    ''' file has no such section.
    ''' </summary>
    Private Function SectionName(ByVal section As String) As String
        Dim m As Match = Regex.Match(Me.fileLines, "^\s*\[(" & Regex.Escape(section.Trim()) & ")\]", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, section.Trim())
    End Function

    ''' <summary>
    ''' The keys of a section, in lower case; the section is found whatever its case.
    ''' </summary>
    Public Function AllKeysInSection(ByVal section As String) As List(Of String)
        Return GetSection(SectionName(section)).Select(Function(kv) kv.Key.ToLower()).ToList()
    End Function

    ''' <summary>
    ''' A key's value, section and key found whatever their case; an empty string when absent.
    ''' </summary>
    Public Function GetIniValue(ByVal section As String, ByVal key As String) As String
        For Each kv In GetSection(SectionName(section))
            If String.Compare(kv.Key, key, True) = 0 Then Return kv.Value
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Sets a key's value in the text held in memory, adding the key or the section if needed.
    ''' XmlDoc.Save writes it to a file.
    ''' </summary>
    Public Sub SetIniValue(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim sName As String = SectionName(section)
        Dim sec As Match = Regex.Match(Me.fileLines, "^\s*\[" & Regex.Escape(sName) & "\][^\n]*\n?", RegexOptions.Multiline)
        If Not sec.Success Then
            Me.fileLines = Me.fileLines.TrimEnd() & Environment.NewLine & "[" & sName & "]" & Environment.NewLine & key & "=" & value & Environment.NewLine
            Return
        End If
        Dim bodyStart As Integer = sec.Index + sec.Length
        Dim nextSec As Match = Regex.Match(Me.fileLines.Substring(bodyStart), "^\s*\[", RegexOptions.Multiline)
        Dim bodyLen As Integer = If(nextSec.Success, nextSec.Index, Me.fileLines.Length - bodyStart)
        Dim body As String = Me.fileLines.Substring(bodyStart, bodyLen)
        Dim keyLine As New Regex("^[ \t]*" & Regex.Escape(key) & "[ \t]*=[^\r\n]*", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        If keyLine.IsMatch(body) Then
            body = keyLine.Replace(body, (key & "=" & value).Replace("$", "$$"), 1)
        Else
            body = key & "=" & value & Environment.NewLine & body
        End If
        Me.fileLines = Me.fileLines.Substring(0, bodyStart) & body & Me.fileLines.Substring(bodyStart + bodyLen)
    End Sub

    ''' <summary>
    ''' The file as an XML document: its INI text, unescaped, is the text of one root element, so a
    ''' saved document is a file that this reader parses again.
    ''' </summary>
    Public ReadOnly Property XmlDoc As Xml.XmlDocument
        Get
            Dim doc As New Xml.XmlDocument
            Dim root As Xml.XmlElement = doc.CreateElement("Cases")
            root.AppendChild(doc.CreateCDataSection(Environment.NewLine & Regex.Replace(Me.fileLines, "<!\[CDATA\[|\]\]>|<[^>]*>", "").Trim() & Environment.NewLine))
            doc.AppendChild(root)
            Return doc
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Dispose of the class resources
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Private Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.fileLines = vbNullString
            End If

        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class

''' <summary>
''' An exception raised if the IniFileReader is not initialized but used to attempt to 
''' strip or replace a string in its INI file
''' </summary>
''' <remarks></remarks>
Public Class IniFileReaderNotInitializedException
    Inherits ApplicationException

    Public Overrides ReadOnly Property Message As String
        Get
            ' Always this fixed text, whatever message a caller passes in.
            Return "The IniFileReader instance has not been properly initialized."
        End Get
    End Property


End Class
