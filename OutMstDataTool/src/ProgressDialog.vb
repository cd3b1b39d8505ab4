''' <summary>
''' Runs a piece of work on a BackgroundWorker while it is shown, with its caption as the title and
''' each progress message in the label. It closes with OK when the work set e.Result to OK, and
''' with Cancel when the work set e.Cancel or threw.
''' </summary>
Public Class ProgressDialog

    Public Sub New(caption As String, work As System.ComponentModel.DoWorkEventHandler)
        InitializeComponent()
        Me.Text = caption
        AddHandler BackgroundWorker1.DoWork, work
    End Sub

    Private Sub ProgressDialog_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Label1.Text = Convert.ToString(e.UserState)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' e.Result throws when the work was cancelled or threw, so it is read last.
        If e.Error Is Nothing AndAlso Not e.Cancelled AndAlso System.Windows.Forms.DialogResult.OK.Equals(e.Result) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

End Class
