' Modal dialog that collects a keyword from the tbSqna box and hands it to the caller through
' propMs. OK returns the trimmed text, but only when it is non-empty.
Imports System.Windows.Forms

Public Class KeywordDialog
    Dim ms As String

    Public ReadOnly Property propMs() As String
        Get
            Return ms
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ms = tbSqna.Text.Trim
        ' Whitespace-only input leaves the dialog open with no DialogResult set, so a caller never
        ' gets OK with an empty propMs.
        If ms = String.Empty Then
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub KeywordDialog_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        ' Put the caret in the text box every time the dialog becomes active.
        tbSqna.Select()
    End Sub
End Class
