' Shows an update's progress: loading the form starts the update, each start event shows the title
' and progress value, and the completion event closes the form.
Imports updater

Public Class frmUpdate
    Public WithEvents WUPD As New UpdateMe
    Private Sub WUPD_onCompleteUpdate(ByVal onok As Boolean) Handles WUPD.onCompleteUpdate
        Me.Close()
    End Sub
    Private Sub WUPD_onStartUpdate(ByRef nCount As String, ByVal nTitle As String) Handles WUPD.onStartUpdate
        Me.Show()
        Me.Refresh()
        Label1.Text = nTitle
        Label1.Refresh()
        ' nCount must parse as an integer within the bar's Minimum–Maximum range, or this line
        ' throws.
        ProgressBar1.Value = CInt(nCount)
    End Sub
    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning a WithEvents field reattaches the Handles methods to the new instance.
        WUPD = New UpdateMe
        WUPD.SubRunUpdate(Application.StartupPath, "Alvodor Dictionary", "Wdic")
    End Sub
    ''' <summary>
    ''' End stops the whole application, not only this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub
End Class
