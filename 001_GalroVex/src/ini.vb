Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Holds the whole text of one INI file in memory and parses sections on demand. Nothing is ever
''' written back.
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
            Dim sectlines() As String = m.Groups(2).Value.Trim().Split(Environment.NewLine)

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
