<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigurationLocationDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbFileServer = New System.Windows.Forms.RadioButton
        Me.rbWebServer = New System.Windows.Forms.RadioButton
        Me.txtFileServerUNC = New System.Windows.Forms.TextBox
        Me.txtWebServerPath = New System.Windows.Forms.TextBox
        Me.btnBrowseNetworkPath = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'rbFileServer
        '
        Me.rbFileServer.AutoSize = True
        Me.rbFileServer.Location = New System.Drawing.Point(12, 2)
        Me.rbFileServer.Name = "rbFileServer"
        Me.rbFileServer.Size = New System.Drawing.Size(122, 17)
        Me.rbFileServer.TabIndex = 0
        Me.rbFileServer.TabStop = True
        Me.rbFileServer.Text = "Windows File Server"
        Me.rbFileServer.UseVisualStyleBackColor = True
        '
        'rbWebServer
        '
        Me.rbWebServer.AutoSize = True
        Me.rbWebServer.Location = New System.Drawing.Point(12, 41)
        Me.rbWebServer.Name = "rbWebServer"
        Me.rbWebServer.Size = New System.Drawing.Size(79, 17)
        Me.rbWebServer.TabIndex = 1
        Me.rbWebServer.TabStop = True
        Me.rbWebServer.Text = "WebServer"
        Me.rbWebServer.UseVisualStyleBackColor = True
        '
        'txtFileServerUNC
        '
        Me.txtFileServerUNC.Location = New System.Drawing.Point(13, 19)
        Me.txtFileServerUNC.Name = "txtFileServerUNC"
        Me.txtFileServerUNC.Size = New System.Drawing.Size(367, 20)
        Me.txtFileServerUNC.TabIndex = 2
        '
        'txtWebServerPath
        '
        Me.txtWebServerPath.Location = New System.Drawing.Point(12, 62)
        Me.txtWebServerPath.Name = "txtWebServerPath"
        Me.txtWebServerPath.Size = New System.Drawing.Size(367, 20)
        Me.txtWebServerPath.TabIndex = 3
        '
        'btnBrowseNetworkPath
        '
        Me.btnBrowseNetworkPath.Location = New System.Drawing.Point(380, 17)
        Me.btnBrowseNetworkPath.Name = "btnBrowseNetworkPath"
        Me.btnBrowseNetworkPath.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowseNetworkPath.TabIndex = 4
        Me.btnBrowseNetworkPath.Text = "..."
        Me.btnBrowseNetworkPath.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(224, 88)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(305, 88)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ConfigurationLocationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(415, 117)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnBrowseNetworkPath)
        Me.Controls.Add(Me.txtWebServerPath)
        Me.Controls.Add(Me.txtFileServerUNC)
        Me.Controls.Add(Me.rbWebServer)
        Me.Controls.Add(Me.rbFileServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ConfigurationLocationDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Personify Automatic Update Configuration Location"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents rbFileServer As System.Windows.Forms.RadioButton
    Private WithEvents rbWebServer As System.Windows.Forms.RadioButton
    Private WithEvents txtFileServerUNC As System.Windows.Forms.TextBox
    Private WithEvents txtWebServerPath As System.Windows.Forms.TextBox
    Private WithEvents btnBrowseNetworkPath As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button
End Class
