' Stand-in for the ComponentOne C1Zip library that FrmBackup uses. It does the real zip work through
' System.IO.Compression: Create starts an empty archive, Entries.Add stores a file, Extract writes
' an entry back to disk. Entry names use "/" between folders.
Imports System.IO
Imports System.IO.Compression

Namespace Global.C1.C1Zip

    Public Class C1ZipFile
        Friend FileName As String
        Public ReadOnly Property Entries As C1ZipEntryCollection

        Public Sub New()
            Entries = New C1ZipEntryCollection(Me)
        End Sub

        Public Sub Create(ByVal fileName As String)
            Me.FileName = fileName
            Using z As ZipArchive = ZipFile.Open(fileName, ZipArchiveMode.Create)
            End Using
        End Sub

        Public Sub Open(ByVal fileName As String)
            Me.FileName = fileName
            ZipFile.OpenRead(fileName).Dispose()
        End Sub
    End Class

    Public Class C1ZipEntry
        Private ReadOnly zip As C1ZipFile
        Public ReadOnly Property FileName As String

        Friend Sub New(ByVal zip As C1ZipFile, ByVal fileName As String)
            Me.zip = zip
            Me.FileName = fileName
        End Sub

        ''' <summary>Reads the whole entry back; False when it can't be read to its stored length.</summary>
        Public Function CheckCRC32() As Boolean
            Try
                Using z As ZipArchive = ZipFile.OpenRead(zip.FileName)
                    Dim entry As ZipArchiveEntry = z.GetEntry(FileName)
                    Dim total As Long = 0
                    Dim buffer(8191) As Byte
                    Using s As Stream = entry.Open()
                        Dim n As Integer = s.Read(buffer, 0, buffer.Length)
                        Do While n > 0
                            total += n
                            n = s.Read(buffer, 0, buffer.Length)
                        Loop
                    End Using
                    Return total = entry.Length
                End Using
            Catch
                Return False
            End Try
        End Function
    End Class

    Public Class C1ZipEntryCollection
        Implements IEnumerable

        Private ReadOnly zip As C1ZipFile

        Friend Sub New(ByVal zip As C1ZipFile)
            Me.zip = zip
        End Sub

        Private Function Names() As List(Of String)
            Using z As ZipArchive = ZipFile.OpenRead(zip.FileName)
                Return z.Entries.Select(Function(en) en.FullName).ToList()
            End Using
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Names().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As C1ZipEntry
            Get
                Return New C1ZipEntry(zip, Names()(index))
            End Get
        End Property

        ''' <summary>Stores a file under its bare name.</summary>
        Public Sub Add(ByVal fileName As String)
            Add(fileName, 0)
        End Sub

        ''' <summary>Stores a file under its name and the last pathLevels folders above it.</summary>
        Public Sub Add(ByVal fileName As String, ByVal pathLevels As Integer)
            Dim parts() As String = fileName.Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim first As Integer = Math.Max(0, parts.Length - 1 - pathLevels)
            Dim entryName As String = String.Join("/", parts, first, parts.Length - first)
            Using z As ZipArchive = ZipFile.Open(zip.FileName, ZipArchiveMode.Update)
                Dim old As ZipArchiveEntry = z.GetEntry(entryName)
                If old IsNot Nothing Then old.Delete()
                z.CreateEntryFromFile(fileName, entryName)
            End Using
        End Sub

        Public Sub Extract(ByVal entryName As String, ByVal destFileName As String)
            Using z As ZipArchive = ZipFile.OpenRead(zip.FileName)
                Dim dir As String = Path.GetDirectoryName(destFileName)
                If dir.Length > 0 Then Directory.CreateDirectory(dir)
                z.GetEntry(entryName).ExtractToFile(destFileName, True)
            End Using
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Names().Select(Function(n) New C1ZipEntry(zip, n)).GetEnumerator()
        End Function
    End Class
End Namespace
