' Partial Windows Forms dialog declaring four tab pages and its search state: a public cancel
' flag, the search text, and position and progress fields.
Partial Friend Class FrmSearch
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Public bCancel As Boolean 'was cancel pressed?
    Dim strSearch As String 'search string
    Private lastcompleted As Integer
    Private changing As Boolean
    Private nIndex As Integer
    ''' <summary>
    ''' Untyped ArrayList, so items come out as Object and must be cast when read.
    ''' </summary>
    Private aChapList As System.Collections.ArrayList
End Class
