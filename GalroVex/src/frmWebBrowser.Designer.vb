<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebBrowser
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Button1 = New System.Windows.Forms.Button()
        SuspendLayout()
        ' 
        ' WebBrowser1
        ' 
        WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        WebBrowser1.Location = New System.Drawing.Point(0, 0)
        WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        WebBrowser1.Name = "WebBrowser1"
        WebBrowser1.Size = New System.Drawing.Size(392, 271)
        WebBrowser1.TabIndex = 0
        ' 
        ' Button1
        ' 
        Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Button1.Location = New System.Drawing.Point(114, 51)
        Button1.Name = "Button1"
        Button1.Size = New System.Drawing.Size(75, 23)
        Button1.TabIndex = 1
        Button1.Text = "Button1"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' frmWebBrowser
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        CancelButton = Button1
        ClientSize = New System.Drawing.Size(392, 271)
        Controls.Add(WebBrowser1)
        Controls.Add(Button1)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        KeyPreview = True
        Name = "frmWebBrowser"
        Text = "Neue Rep Data"
        TopMost = True
        ResumeLayout(False)
    End Sub

    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Button1 As Button
End Class
