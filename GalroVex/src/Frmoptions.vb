Option Explicit On

Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'bmobox
    Private mseY As Integer
    'setting up arrays for repdesigner
    'dirty if repertoire fonts etc are changed
    Private RepDirty As Boolean


    'dirty if mmb/s changed
    Private MMdirty As Boolean
    Private MMSDirty As Boolean
    ''' <summary>
    ''' Short holds only -32768 to 32767, so any value stored here must fit that range or the
    ''' assignment overflows.
    ''' </summary>
    Private OldList As Short
    Private sOrder As String
    ''' <summary>
    ''' These arrays are declared without bounds, so each one stays Nothing until an array is
    ''' assigned to it. Indexing one before then raises a NullReferenceException.
    ''' </summary>
    Private aSSFont() As Button
    Private aSSCol() As Button
    Private aSSBck() As Button
    Private aSSWiz() As Button

    ''' <summary>
    ''' Dim at class level gives these fields Private scope. nStyle starts at zero, which is
    ''' FontStyle.Regular, until it is assigned.
    ''' </summary>
    Dim nStyle As FontStyle
    ''' <summary>
    ''' Font and SolidBrush each hold a GDI+ handle that is released only when the object is
    ''' disposed or finalized. Whatever code assigns a new object to either field is responsible for
    ''' disposing the one it replaces.
    ''' </summary>
    Dim fFont As Font
    Dim bBr As SolidBrush
    Dim bImageDirty As Boolean
    ''' <summary>
    ''' Both sorters stay Nothing until an instance is created for them.
    ''' </summary>
    Dim lvwColumnSorter1 As ListViewColumnSorter
    Dim lvwColumnSorter2 As ListViewColumnSorter

End Class
