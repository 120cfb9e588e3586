''' <summary>
''' Shows the entries of EstonianMorphology.slSõnaliigid in a two-column list view, filled once on
''' Load. OK and Cancel only close the dialog with the matching result, so nothing is edited here.
''' </summary>
Public Class frmDlgSõnaliigid

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub frmDlgSõnaliigid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim lvItem As ListViewItem
        Dim key As String

        ' Each key fills a row's first column and its mapped value the second, and rows follow the
        ' collection's own key order.
        For Each key In EstonianMorphology.slSõnaliigid.Keys

            lvItem = New ListViewItem(key)
            lvItem.SubItems.Add(EstonianMorphology.slSõnaliigid(key))
            Me.lvSõnaliigid.Items.Add(lvItem)

        Next key

    End Sub

End Class
