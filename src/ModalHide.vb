' These dialogs end their ShowDialog with Hide(). Mono gives back the forms that ShowDialog disabled
' only when the dialog raises its close events, which it skips while DialogResult is None; it keeps
' the last DialogResult into the next ShowDialog, and it disables a dialog that was shown and
' hidden before along with the other forms: a dialog starts enabled at None, and one hidden with
' None answers Cancel (as ShowDialog returns for it anyway).
Module bmModalHide
    Friend Sub EndModalByHide(ByVal poForm As Form)
        If Not poForm.Modal Then Exit Sub
        If poForm.Visible Then
            poForm.Enabled = True
            poForm.DialogResult = DialogResult.None
        ElseIf poForm.DialogResult = DialogResult.None Then
            poForm.DialogResult = DialogResult.Cancel
        End If
    End Sub
End Module

Partial Class fmAvmMsg
    Private Sub ModalHide_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        EndModalByHide(Me)
    End Sub

    ' Shown also without ShowDialog (ShowMsg), it stays among the open forms when hidden, and Mono's
    ' ShowDialog of another form disables it there (Windows disables only the visible ones); then
    ' its own ShowDialog (ShowWait) fails: hidden, it stays enabled.
    Private Sub ModalHide_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged
        If Not Visible AndAlso Not Enabled Then Enabled = True
    End Sub

    ' Shown without ShowDialog (ShowMsg) over the modal payment screen, it goes under that in the
    ' window manager's stack: on top, as Windows puts a newly shown form.
    Private Sub ModalHide_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        TopMost = True
    End Sub
End Class

Partial Class fmItem
    Private Sub ModalHide_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        EndModalByHide(Me)
    End Sub
End Class

Partial Class fmList
    Private Sub ModalHide_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        EndModalByHide(Me)
    End Sub
End Class

Partial Class fmPayMent
    Private Sub ModalHide_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        EndModalByHide(Me)
    End Sub
End Class

Partial Class frmSelectMPO
    Private Sub ModalHide_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        EndModalByHide(Me)
    End Sub
End Class
