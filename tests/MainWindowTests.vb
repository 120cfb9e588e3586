Public Class MainWindowTests

    Private Shared Function rida(ByVal lv As ListView, ByVal i As Integer) As String
        Dim osad As New List(Of String)
        For Each s As ListViewItem.ListViewSubItem In lv.Items(i).SubItems
            osad.Add(s.Text)
        Next
        Return String.Join("|", osad.ToArray)
    End Function

    <Fact>
    Public Sub Analüüs_NäitabLugemidTundmatutJaTühja()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.radVorminimi.Checked = True
                   f.txtSqnaOld.Text = "kalale"
                   f.btnAnalyys.PerformClick()
                   Assert.Equal("1|kalale|kala+le|SgAll|kala|01|S: nimisõna|ainsuse alaleütlev", rida(f.lvTulemus, 0))
                   Assert.Contains("kalale =kala+le  (SgAll  >kala !01_S", f.txtTulemus.Text)

                   f.txtSqnaOld.Text = "xyzq"
                   f.btnAnalyys.PerformClick()
                   Assert.Equal("|### xyzq", rida(f.lvTulemus, 0))

                   f.txtSqnaOld.Text = "  "
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("### xyzq", f.txtTulemus.Text)
               End Sub)
    End Sub

End Class
