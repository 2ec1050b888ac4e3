''' <summary>
''' Download preview. Form1 shows it with the table and waits until bPreviewCMDFlag is nonzero:
''' OK sets 1 and Form1 sends the table as edited here; any other close sets 2 and gives the
''' Download menu item back.
''' </summary>
Public Class formEditCMD

    Private Sub btnCMDOK_Click(sender As System.Object, e As System.EventArgs) Handles btnCMDOK.Click
        ' The box shows lines with CR LF (a bare LF when typed under Mono); the table goes to the
        ' device with a bare CR.
        Form1.sCOMSENDBUF = tbxCMDStrCheck.Text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
        Form1.bPreviewCMDFlag = 1
        Me.Close()
    End Sub

    Private Sub formEditCMD_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If (Form1.bPreviewCMDFlag = 0) Then
            Form1.bPreviewCMDFlag = 2
            Form1.DownloadToolStripMenuItem.Enabled = True
        End If
    End Sub
End Class
