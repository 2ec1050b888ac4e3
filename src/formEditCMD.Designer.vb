<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditCMD
    Inherits System.Windows.Forms.Form

    'Form overrides Dispose to clean up the component list.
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
        Me.tbxCMDStrCheck = New System.Windows.Forms.TextBox()
        Me.btnCMDOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbxCMDStrCheck
        '
        Me.tbxCMDStrCheck.Location = New System.Drawing.Point(12, 12)
        Me.tbxCMDStrCheck.Multiline = True
        Me.tbxCMDStrCheck.Name = "tbxCMDStrCheck"
        Me.tbxCMDStrCheck.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbxCMDStrCheck.Size = New System.Drawing.Size(360, 400)
        Me.tbxCMDStrCheck.TabIndex = 0
        Me.tbxCMDStrCheck.WordWrap = False
        '
        'btnCMDOK
        '
        Me.btnCMDOK.Location = New System.Drawing.Point(297, 420)
        Me.btnCMDOK.Name = "btnCMDOK"
        Me.btnCMDOK.Size = New System.Drawing.Size(75, 28)
        Me.btnCMDOK.TabIndex = 1
        Me.btnCMDOK.Text = "OK"
        Me.btnCMDOK.UseVisualStyleBackColor = True
        '
        'formEditCMD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 460)
        Me.Controls.Add(Me.tbxCMDStrCheck)
        Me.Controls.Add(Me.btnCMDOK)
        Me.Name = "formEditCMD"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download Preview"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbxCMDStrCheck As System.Windows.Forms.TextBox
    Friend WithEvents btnCMDOK As System.Windows.Forms.Button
End Class
