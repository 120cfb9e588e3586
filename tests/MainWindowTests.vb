''' <summary>
''' Drives the program's main window through each analysis button on Ui's form thread and compares
''' result rows, the text output and the status line with fixed expectations. Rida flattens one list
''' row for these checks and is also used by ErandidTests. Every test starts from Ui.Peaaken, which
''' clears the saved lastData and ctlOnFront, except that one test reopens the window with settings
''' kept to check what persisted.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Joins every subitem of row i, first column included, with "|", so empty cells leave adjacent
    ''' bars, as in "|### xyzq". Throws if row i does not exist.
    ''' </summary>
    Friend Shared Function Rida(ByVal lv As ListView, ByVal i As Integer) As String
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
                   f.txtSqnaOld.Text = "kalale"
                   f.btnAnalyys.PerformClick()
                   Assert.Equal("1|kalale|kala+le|SgAll|kala|01|S: nimisõna|ainsuse alaleütlev", Rida(f.lvTulemus, 0))
                   Assert.Contains("kalale =kala+le  (SgAll  >kala !01_S", f.txtTulemus.Text)

                   f.txtSqnaOld.Text = "xyzq"
                   f.btnAnalyys.PerformClick()
                   ' An unknown word gets an empty first column and "### xyzq" in the second.
                   Assert.Equal("|### xyzq", Rida(f.lvTulemus, 0))

                   f.txtSqnaOld.Text = "  "
                   ' Whitespace-only input still leaves the earlier "### xyzq" in the text output.
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("### xyzq", f.txtTulemus.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Süntees_AnnabParadigmaJaMärgitudLemma()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "kala"
                   f.btnSyntees.PerformClick()
                   ' Row 0 is a header with the type and variant; row 18 holds the plural
                   ' partitive "kalu".
                   Assert.Equal("|1_S var 1", Rida(f.lvTulemus, 0))
                   Assert.Equal("18|PlP|kalu|3||||mitmuse osastav", Rida(f.lvTulemus, 18))
                   Assert.Equal("Süntees: ""kala"" (kala): 28 vorm(i).", f.slWorking.Text)

                   ' With chkVäljundiMärgid on, the lemma carries its mark ("`laulma"), both in
                   ' the tab-separated text and in the status line.
                   f.chkVäljundiMärgid.Checked = True
                   f.txtSqnaOld.Text = "laulma"
                   f.btnSyntees.PerformClick()
                   Assert.StartsWith("laulma" & vbTab & "-----" & vbTab & "`laulma", f.txtTulemus.Text)
                   Assert.Equal("Süntees: ""laulma"" (`laulma 27_V): 18 vorm(i).", f.slWorking.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Tüübituvastus_IgaleSõnaleTüübidJaSõnaliik()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "kõrv|kala"
                   f.btnTyybid.PerformClick()
                   ' Two possible types for one word are joined with "~".
                   Assert.Equal("1|kõrv|22~23|S: nimisõna", Rida(f.lvTulemus, 0))
                   Assert.Equal("2|kala|01|S: nimisõna", Rida(f.lvTulemus, 1))
               End Sub)
    End Sub

    <Fact>
    Public Sub Vältetuvastus_MärgitudLemmaTundmatuJääbSamaks()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "laulma"
                   f.btnVälted.PerformClick()
                   Assert.Equal("1|`laulma|27|V: tegusõna", Rida(f.lvTulemus, 0))

                   f.txtSqnaOld.Text = "xyz"
                   f.btnVälted.PerformClick()
                   ' An unknown word is echoed unchanged, once per output line.
                   Assert.Equal("xyz" & vbCrLf & "xyz" & vbCrLf, f.txtTulemus.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Silbitus_SilbidSilpideJaTähtedeArv()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "analüüsima"
                   f.btnSilbitus.PerformClick()
                   ' Columns are the hyphenated syllables, the syllable count (5) and the letter
                   ' count (10).
                   Assert.Equal("1|a-na-lüü-si-ma|5|10", Rida(f.lvTulemus, 0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Valikud_JõuavadMootorisseJaTulevadTagasi()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "raudteele"
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("### raudteele", f.txtTulemus.Text)
                   ' Both options are off at first, so "raudteele" is unknown; with them on, it is
                   ' split as a compound and radSisekood shows the form as the code "18".
                   f.chkLiitsqnaga.Checked = True
                   f.radSisekood.Checked = True
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("# ----------" & vbCrLf & "raudteele =raud+tee+le  (18  >raud+tee !26_S", f.txtTulemus.Text)

                   f.txtSqnaOld.Text = "laulja"
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("### laulja", f.txtTulemus.Text)
                   f.chkTuletusega.Checked = True
                   f.btnAnalyys.PerformClick()
                   Assert.Contains("laulja %laul )ja <laulma ;27_V", f.txtTulemus.Text)
                   ' Row 1 carries the derivation split: stem, suffix, base verb, type, part of
                   ' speech and category.
                   Assert.Equal("1|laulja|laul|ja|laulma|27|V: tegusõna|tegijanimi", Rida(f.lvTulemus, 1))

                   ' After this click the list view is in front (child index 0) and the button
                   ' reads "Tekstina"; closing the form stores the settings.
                   f.btnBringToFront.PerformClick()
                   f.Close()
                   ' Reload discards in-memory values and rereads stored ones, so the later checks
                   ' prove the values were saved.
                   Global.belviTor.My.Settings.Reload()

                   f = Ui.Peaaken(seadedAlles:=True)
                   Assert.Equal("laulja", f.txtSqnaOld.Text)
                   Assert.True(f.chkTuletusega.Checked And f.chkLiitsqnaga.Checked And f.radSisekood.Checked)
                   Assert.False(f.chkSqnastikuga.Checked)
                   Assert.Equal("Tekstina", f.btnBringToFront.Text)
                   Assert.Equal(0, f.Controls.GetChildIndex(f.lvTulemus))
               End Sub)
    End Sub

    <Fact>
    Public Sub Spikker_SõnaliigidProgrammistJaLõpeta()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.SõnaliigidToolStripMenuItem.PerformClick()
                   ' No responder is queued, so this click returns with frmDlgSõnaliigid open
                   ' rather than modal, and its default instance can be inspected.
                   Dim liigid = Global.belviTor.My.MyProject.Forms.frmDlgSõnaliigid
                   Assert.Equal(13, liigid.lvSõnaliigid.Items.Count)
                   Assert.Equal("nimisõna", liigid.lvSõnaliigid.FindItemWithText("S").SubItems(1).Text)

                   Dim pealkiri As String = Nothing
                   ' The about box is modal; its responder records the title and presses OK so the
                   ' click can return.
                   Ui.Vasta(Ui.Dialoog(Of belviTor.aboutBelviTor)(Sub(d)
                                                                     pealkiri = d.lblTitle.Text
                                                                     d.OKButton.PerformClick()
                                                                 End Sub))
                   f.tsmiProgrammist.PerformClick()
                   Assert.Equal("belviTor", pealkiri)

                   f.tsmiQuit.PerformClick()
                   Assert.True(f.IsDisposed)
               End Sub)
    End Sub

End Class
