<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdateStatusDialog
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblStatusLine1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblStatusLine1
        '
        Me.lblStatusLine1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatusLine1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusLine1.ForeColor = System.Drawing.Color.Blue
        Me.lblStatusLine1.Location = New System.Drawing.Point(0, 0)
        Me.lblStatusLine1.Name = "lblStatusLine1"
        Me.lblStatusLine1.Size = New System.Drawing.Size(502, 40)
        Me.lblStatusLine1.TabIndex = 0
        Me.lblStatusLine1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdateStatusDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 40)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatusLine1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "UpdateStatusDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Personify Automatic Updates"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents lblStatusLine1 As System.Windows.Forms.Label

End Class
