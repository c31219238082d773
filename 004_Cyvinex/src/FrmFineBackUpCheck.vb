' Sets DialogResult.OK, clears ModAll.FineBackUpReCheck when CheckBox1 is ticked, then closes the
' form; the cleared flag outlives the dialog.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms

Public Class FrmFineBackUpCheck

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        If Me.CheckBox1.Checked = True Then
            ModAll.FineBackUpReCheck = False
        End If
        Me.Close()
    End Sub
End Class
