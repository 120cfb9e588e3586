Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the paradigm of the word in txtSqnaOld. The cleaned word is split on "|" into
    ''' candidates, and each distinct lemma goes through leiaTyybid and then paradigmaString. The
    ''' parsed records fill lvTulemus and txtTulemus, and the status line reports the total number
    ''' of forms.
    ''' </summary>
    Private Sub btnSyntees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyntees.Click
        Dim sqnaOld As String
        Dim vormikood, sqna As String
        Dim sõned() As String
        Dim sqnaMuudetud As String
        Dim märgitud As Short

        sqnaOld = txtSqnaOld.Text.Trim
        ' Blank input returns at once, so the previous table, text and status stay in place.
        If (sqnaOld.Length = 0) Then Exit Sub

        slWorking.Text = String.Empty

        sqnaMuudetud = sqnaOld
        If chkMarkSqna.Checked Then
            ' Only the text after the last separator from lsPiirid is kept. Example: "raud-tee"
            ' gives "tee". With no separator, LastIndexOfAny returns -1 and the whole word stays.
            sqnaMuudetud = sqnaMuudetud.Substring(sqnaMuudetud.LastIndexOfAny(lsPiirid) + 1)
        End If

        ' Digits, punctuation and spaces are dropped here, so an input made only of them leaves an
        ' empty word for the engine calls.
        sqnaMuudetud = Regex.Replace(sqnaMuudetud, mitteTähedPtrn, String.Empty)

        ' märgitud is passed to both engine calls and is 1 exactly when the word went through
        ' getValtegaSqna.
        If chkVäljundiMärgid.Checked Then
            märgitud = 1
            sqna = getValtegaSqna(sqnaMuudetud)
        Else
            märgitud = 0
            sqna = sqnaMuudetud
        End If

        Dim viis, koodiKuju As Short
        Dim vormeKokku As Integer


        ' viis starts at 0. After each paradigmaString call, its value picks one of the three
        ' output layouts below, and any other value adds nothing for that lemma.
        viis = 0
        koodiKuju = vkKujuIndex


        ' The radio index is rotated before it is passed on: 0 gives 2, 1 gives 0, 2 gives 1, and
        ' 3 gives 2, the same as 0.
        koodiKuju = (koodiKuju + 2) Mod 3
        vormeKokku = 0
        Dim sõnuKokku As Integer = 0
        Dim tulemusTekst As String = String.Empty


        ' Clear also removes the columns, so the eight headers are added again on every run, and
        ' each form row below supplies its cells in this order.
        lvTulemus.Clear()
        lvTulemus.Columns.Add("Nr")
        lvTulemus.Columns.Add("Vormikood")
        lvTulemus.Columns.Add("Vorm1")
        lvTulemus.Columns.Add("Tüve pikkus")
        lvTulemus.Columns.Add("Paralleel")
        lvTulemus.Columns.Add("Vorm2")
        lvTulemus.Columns.Add("Tüve pikkus")
        lvTulemus.Columns.Add("Vorminimi")

        Dim lvi As ListViewItem

        Dim puhver As New String(vbNullChar, 1024)
        ' Both sets start with ";" and every entry is followed by ";", so Contains(";" & x & ";")
        ' matches whole entries only.
        Dim nähtudSõned As String = ";"
        Dim nähtudLemmad As String = ";"

        sõned = sqna.Split("|"c)

        For Each sõne As String In sõned
            If nähtudSõned.Contains(";" & sõne & ";") Then Continue For
            nähtudSõned &= sõne & ";"

            Dim tühik As Integer
            ' Text after the last space is cut off before the lookup, so "abc 11" and "abc 12"
            ' both become "abc", and the second set lets that lemma run only once.
            tühik = sõne.LastIndexOf(" ")
            If (tühik > -1) Then
                sõne = sõne.Substring(0, tühik).Trim
            End If
            If nähtudLemmad.Contains(";" & sõne & ";") Then Continue For
            nähtudLemmad &= sõne & ";"

            puhver = String.Empty
            Dim paralleelid As Short = leiaTyybid(sõne, puhver, märgitud)
            sõnuKokku += paralleelid

            ' The size argument is the type count times 110; for example, 3 types give 330.
            Dim tüübiSuurus As Short = 110
            Dim r As Short

            ' The paradigm is read back from this 10000-character NUL buffer, where Trim0 cuts at
            ' the first NUL.
            puhver = New String(vbNullChar, 10000)

            r = paradigmaString(sõne, märgitud, koodiKuju, puhver, paralleelid * tüübiSuurus, viis)
            puhver = Trim0(puhver).Trim()
            vormeKokku += r

            ' From the second line on, the text between the first tab and the first "(" is
            ' collected until a line without a tab or one whose first field is "Rpl". Repeats and
            ' the original input are left out, and "#" is shown as "-". Each collected line must
            ' contain "(" after its tab.
            If (viis = 12) Then
                Dim liikuv As String
                Dim sarn As String
                Dim s As String
                Dim p_ As Integer
                liikuv = "; "
                ' Reassigning sõned does not disturb the outer For Each, which keeps the array it
                ' started with.
                sõned = puhver.Split(vbCr)
                For rNr = 1 To sõned.GetUpperBound(0)
                    sarn = sõned(rNr)
                    p_ = sarn.IndexOf(vbTab)
                    If (p_ < 0) Then Exit For
                    s = sarn.Substring(0, p_).Trim
                    If (s = "Rpl") Then Exit For
                    sarn = sarn.Substring(sarn.IndexOf(vbTab) + 1)
                    sarn = sarn.Substring(0, sarn.IndexOf("(")).Trim
                    If (liikuv.IndexOf("; " & sarn & "; ") < 0) AndAlso (sarn = sqnaOld) = False Then
                        If (sarn = "#") Then sarn = "-"
                        liikuv &= sarn & "; "
                    End If
                Next
                ' Only the trailing "; " is removed, so values "abc" and "abd" give "; abc; abd",
                ' and no values give an empty string.
                liikuv = liikuv.Substring(0, liikuv.Length - 2)
                ' The list replaces the text instead of adding to it, so only the last lemma's
                ' list is shown.
                tulemusTekst = liikuv
            ElseIf viis = 0 Then

                Dim reaNr As Integer = 0
                ' A blank line in the text and an empty row in the table separate the blocks of
                ' consecutive lemmas.
                If (tulemusTekst.Length > 0) Then
                    tulemusTekst &= vbCrLf & vbCrLf
                    lvTulemus.Items.Add("")
                End If
                tulemusTekst &= sqnaOld & vbTab & "-----" & vbTab & sõne

                ' Records are parsed only when r is above 0; otherwise the lemma shows just its
                ' header line.
                If (r > 0) Then
                    Dim väljad() As String
                    ' Records are split on "|" and fields on ";". The first field is
                    ' "type,class,variant" and needs three comma parts. Each later field is
                    ' "Code=form,variant", with alternatives joined by "~", for example
                    ' "19,S,1;SgN=abc,2;SgG=abcd,2~abce,3".
                    sõned = puhver.Split("|"c)
                    For Each paradigma As String In sõned
                        väljad = paradigma.Split(";"c)
                        lvi = New ListViewItem("")
                        Dim päis() As String = väljad(0).Split(","c)
                        Dim valik As String

                        ' With the example header this gives "19_S var 1" in the second column of
                        ' a green row whose first column is empty.
                        valik = päis(0) & "_" & päis(1) & " var " & päis(2)
                        lvi.SubItems.Add(valik)
                        lvi.BackColor = Color.GreenYellow
                        lvTulemus.Items.Add(lvi)

                        tulemusTekst &= vbCrLf & "*** muuttüüp / declination type -- " & päis(0)
                        tulemusTekst &= " *** sõnaliik / part of speech -- " & päis(1)
                        tulemusTekst &= " *** variant " & päis(2)

                        ' reaNr numbers the form rows across all records of the same lemma and
                        ' starts again at 0 for the next lemma.
                        For i = 1 To väljad.GetUpperBound(0)
                            Dim rida As String = väljad(i)
                            ' Each field after the first must contain "="; the code before it is
                            ' left-aligned and padded to ten characters in the text.
                            vormikood = rida.Substring(0, rida.IndexOf("=")).Trim
                            tulemusTekst &= vbCrLf & String.Format("{0,-10}", vormikood)

                            reaNr += 1
                            lvi = New ListViewItem(reaNr)
                            lvi.SubItems.Add(vormikood)

                            Dim väärtus As String = rida.Substring(rida.IndexOf("=") + 1).Trim
                            ' An empty value becomes "-," and is shown as "- ()" with an empty
                            ' variant cell.
                            If väärtus.Length = 0 Then väärtus = "-,"
                            Dim varLemma() As String = väärtus.Split("~")
                            ' Each alternative must contain a comma, because its second part is
                            ' read as the variant. Tracing "SgG=abcd,2~abce,3": the main cells get
                            ' "abcd" and "2", the alternative cells get "~", "abce" and "3", and
                            ' the text line reads "abcd (2) ~ abce (3)".
                            Dim tulVar() As String = varLemma(0).Split(",")

                            Dim tulemus As String = tulVar(0)
                            Dim [variant] As String = tulVar(1)

                            tulemusTekst &= String.Format("{0} ({1})", tulemus, [variant])
                            lvi.SubItems.Add(tulemus)
                            lvi.SubItems.Add([variant])

                            If (varLemma.GetUpperBound(0) > 0) Then
                                tulemus = String.Empty
                                [variant] = String.Empty
                                For j = 1 To varLemma.GetUpperBound(0)
                                    tulVar = varLemma(j).Split(",")
                                    tulemus &= "~" & tulVar(0)
                                    [variant] &= "~" & tulVar(1)
                                Next
                                tulemus = tulemus.Substring(1)
                                [variant] = [variant].Substring(1)
                                tulemusTekst &= " ~ " + String.Format("{0} ({1})", tulemus, [variant])

                                lvi.SubItems.Add("~")
                                lvi.SubItems.Add(tulemus)
                                lvi.SubItems.Add([variant])
                            Else
                                ' Three empty cells keep the form name in the last of the eight
                                ' columns when there are no alternatives.
                                lvi.SubItems.Add("")
                                lvi.SubItems.Add("")
                                lvi.SubItems.Add("")
                            End If
                            ' The SortedList indexer gives Nothing for a code that slKäänded does
                            ' not contain.
                            lvi.SubItems.Add(slKäänded(vormikood))
                            lvTulemus.Items.Add(lvi)
                        Next i

                    Next
                End If

            ElseIf viis = 1 Then
                ' This layout replaces the text with the lemma, a dash field and the raw buffer,
                ' so again only the last lemma is kept.
                tulemusTekst = sõne & vbTab & "-----" & vbTab & puhver
            End If

        Next

        txtTulemus.Text = tulemusTekst & vbCrLf
        ' Moving the caret to the start and scrolling to it shows the top of the result.
        txtTulemus.Select(0, 0)
        txtTulemus.ScrollToCaret()

        lvTulemus.AutoResizeColumns(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)

        ' The status line shows the typed word, the prepared word with its marks and "|"
        ' separators, and the form total.
        slWorking.Text = "Süntees: """ & sqnaOld & """ (" & sqna & "): " & vormeKokku & " vorm(i)."

    End Sub

    ''' <summary>
    ''' Returns the analysis text for one token. "$LA$", "$LL$" and the listed punctuation get fixed
    ''' lines without an engine call. Any other token is written into a 4096-character NUL buffer,
    ''' analysed in place and read back. An empty result gives a "+0 //_Y_ ?, //" line for the
    ''' token, and a failure gives an error line instead of throwing.
    ''' </summary>
    Private Function getAnalüüsVastus(ByVal sqna As String) As String
        Dim analüüsiLubaSümbolid As Short
        Dim analüüsiAlusTagastus As String
        Dim väljundSõned() As String
        Dim analüüsiVastus As String
        Dim analüüsiVastusKordusSLst As SortedList

        analüüsiLubaSümbolid = 4096
        analüüsiAlusTagastus = New String(vbNullChar, analüüsiLubaSümbolid)
        analüüsiVastus = String.Empty
        analüüsiVastusKordusSLst = New SortedList


        If (sqna = "$LA$") Or (sqna = "$LL$") Then
            analüüsiVastus = "    ####'"
        ElseIf (sqna = ".") Or (sqna = ",") Or (sqna = Chr(34)) Or (sqna = "...") Or (sqna = ":") Or (sqna = "-") _
            Or (sqna = "(") Or (sqna = ")") Or (sqna = "!") Or (sqna = "?") Or (sqna = ";") Then
            analüüsiVastus = "    " & sqna & " //_Z_ //"
        Else
            ' Mid overwrites the start of the buffer without changing its length, so the token is
            ' followed by NULs; the limit passed is one less than the buffer length.
            Mid(analüüsiAlusTagastus, 1) = sqna
            Try
                analyys(analüüsiAlusTagastus, analüüsiLubaSümbolid - 1)
                analüüsiVastus = Trim0(analüüsiAlusTagastus).Trim()
                If (analüüsiVastus = String.Empty) Then
                    analüüsiVastus = "    " & sqna & "+0 //_Y_ ?, //"
                    Return analüüsiVastus
                End If

                ' Each non-empty result line is recorded once. A repeated line appends a note
                ' line, which btnAnalyys_Click later skips in the table.
                väljundSõned = analüüsiVastus.Split(vbCr)
                For Each väljundSõne As String In väljundSõned
                    If väljundSõne.Length > 0 Then
                        If analüüsiVastusKordusSLst.ContainsKey(väljundSõne) Then
                            analüüsiVastus &= vbCrLf & "IDENTSED read väljundis: '" & väljundSõne & "'"
                        Else
                            analüüsiVastusKordusSLst.Add(väljundSõne, 1)
                        End If
                    End If
                Next

            Catch ex As SEHException
                Dim sAnalE As String
                Dim sAna_Error As String = New String(vbNullChar, analüüsiLubaSümbolid)

                ' getExceptionData fills this NUL buffer, and its text up to the first NUL is
                ' added to the message; ana_reset is then called only on this path.
                getExceptionData(sAna_Error)

                sAnalE = "Analüüsi võimetus (SEHException): '" & sqna & "'; " & ex.GetType().Name & ": " & ex.Message & ", data='" & Trim0(sAna_Error).Trim() & "'"
                analüüsiVastus = sAnalE
                ana_reset()
            Catch ex As Exception
                Dim sAnalE As String
                ' Other exceptions only produce the message line; ana_reset is not called for
                ' them.
                sAnalE = "Analüüsi võimetus (Exception): '" & sqna & "'; " & ex.GetType().Name & ": " & ex.Message.Trim()
                analüüsiVastus = sAnalE
            End Try
        End If

        Return analüüsiVastus
    End Function

    ''' <summary>
    ''' Shows the analysis of the typed text. Each result line that carries one of two marker sets
    ''' is parsed into a numbered table row, other lines get a row with an empty number, and every
    ''' line also goes to the text box.
    ''' </summary>
    Private Sub btnAnalyys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnalyys.Click
        Dim sqnaOld As String
        Dim sqnaDelim As Char()
        Dim sqnaSplit As String
        Dim andmeSõne As String
        Dim sisseAndmed As String
        Dim värvimärgis As Boolean
        Dim lvi As ListViewItem
        Dim sqnaAlus As String
        Dim tulemusTekst As String

        sqnaOld = txtSqnaOld.Text.Trim()

        If (sqnaOld.Length = 0) Then Exit Sub

        slWorking.Text = String.Empty

        ' The code-format index is passed here unchanged, unlike in synthesis, where it is first
        ' rotated with Mod 3.
        sea_vxljundvorm(vkKujuIndex)
        sqnaAlus = sqnaOld
        sisseAndmed = getAnalüüsVastus(sqnaOld)

        lvTulemus.Clear()
        lvTulemus.Columns.Add("Nr")
        lvTulemus.Columns.Add("Sõnavorm / Tuletis")
        lvTulemus.Columns.Add("Tüvi")
        lvTulemus.Columns.Add("Vormikood")
        lvTulemus.Columns.Add("Lemma / Tuletusalus")
        lvTulemus.Columns.Add("Muuttüüp")
        lvTulemus.Columns.Add("Sõnaliik")
        lvTulemus.Columns.Add("Vorminimi")

        tulemusTekst = sqnaOld

        Dim variante As Integer = 0
        värvimärgis = False

        ' Trim also removes the vbLf left at the start of a piece when lines end in vbCrLf, as the
        ' note lines added by getAnalüüsVastus do.
        For Each andmeSõne In sisseAndmed.Split(vbCr)
            andmeSõne = andmeSõne.Trim
            tulemusTekst &= vbCrLf & andmeSõne


            ' Note lines stay in the text but get no table row.
            If (andmeSõne.StartsWith("IDENTSED read väljundis:")) Then Continue For

            ' All four markers must occur after position 0, and the And operator evaluates every
            ' test.
            If ((andmeSõne.IndexOf(" =") > 0) And (andmeSõne.IndexOf(" (") > 0) And (andmeSõne.IndexOf(" >") > 0) And (andmeSõne.IndexOf(" !") > 0)) Then
                variante += 1
                lvi = New ListViewItem(variante)
                If (värvimärgis) Then lvi.BackColor = Color.Yellow

                Dim analyysOsa() As String
                Dim muutkood As String
                Dim vormikood As String
                Dim lemmaosa() As String
                Dim lemma As String
                Dim sõnaliik As String

                ' The separators are "=" and "!" after any whitespace, and "(" and ">" after two
                ' or more whitespace characters. Example: "a =b  (c  >d !e_f" gives a, b, c, d and
                ' "e_f". The first four fill the next four cells. The fifth must contain "_": "e"
                ' becomes the next cell and "f" is passed to getSõnaLiik.
                sqnaSplit = "\s+=|\s{2,}\(|\s{2,}>|\s+!"
                analyysOsa = Regex.Split(andmeSõne, sqnaSplit)

                vormikood = analyysOsa(2).Trim

                lvi.SubItems.Add(analyysOsa(0).Trim)
                lvi.SubItems.Add(analyysOsa(1).Trim)
                lvi.SubItems.Add(vormikood)
                lvi.SubItems.Add(analyysOsa(3).Trim)

                lemmaosa = analyysOsa(4).Trim.Split("_"c)
                lemma = lemmaosa(0)
                muutkood = lemmaosa(1)

                lvi.SubItems.Add(lemma)


                sõnaliik = getSõnaLiik(muutkood)
                lvi.SubItems.Add(sõnaliik)

                ' When the code has no name, the row ends one cell early.
                If slKäänded.ContainsKey(vormikood) Then
                    lvi.SubItems.Add(slKäänded(vormikood))
                End If

            ElseIf (andmeSõne.IndexOf(" %") > 0) And (andmeSõne.IndexOf(" )") > 0) And (andmeSõne.IndexOf(" <") > 0) And (andmeSõne.IndexOf(" ;") > 0) Then
                variante += 1
                lvi = New ListViewItem(variante)
                If (värvimärgis) Then lvi.BackColor = Color.Yellow

                Dim analyysOsa() As String
                Dim muutkood As String
                Dim vormikood As String
                Dim lemmaosa() As String
                Dim lemma As String
                Dim sõnaliik As String

                ' In this shape each of the four characters splits on its own, so "a %b )c <d
                ' ;e_f" gives the same five trimmed pieces as the other example, and any of these
                ' characters inside a field also splits it.
                sqnaDelim = "%)<;".ToCharArray
                analyysOsa = andmeSõne.Split(sqnaDelim)

                vormikood = analyysOsa(2).Trim

                lvi.SubItems.Add(analyysOsa(0).Trim)
                lvi.SubItems.Add(analyysOsa(1).Trim)
                lvi.SubItems.Add(vormikood)
                lvi.SubItems.Add(analyysOsa(3).Trim)

                lemmaosa = analyysOsa(4).Trim.Split("_"c)
                lemma = lemmaosa(0)
                muutkood = lemmaosa(1)

                lvi.SubItems.Add(lemma)


                sõnaliik = getSõnaLiik(muutkood)
                lvi.SubItems.Add(sõnaliik)

                If slKäänded.ContainsKey(vormikood) Then
                    lvi.SubItems.Add(slKäänded(vormikood))
                End If

            Else
                ' Once this line is seen, every later parsed row of the same run is yellow; the
                ' flag is cleared at the start of each click.
                If (andmeSõne = "# ----------") Then värvimärgis = True
                lvi = New ListViewItem("")
                lvi.SubItems.Add(andmeSõne)
            End If

            ' Lines that match neither shape, empty ones included, still add a row.
            lvTulemus.Items.Add(lvi)

        Next

        txtTulemus.Text = tulemusTekst & vbCrLf

        lvTulemus.AutoResizeColumns(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
        ' The count covers parsed rows only, not note lines or other lines.
        slWorking.Text = "Analüüs: """ & sqnaOld & """: " & _
             variante & " variant(i)."

    End Sub

    Private Sub chkSqnastikuga_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSqnastikuga.CheckedChanged
        ' Converting True to Short gives -1, so Math.Abs passes 1 when checked and 0 when not; the
        ' three handlers below do the same.
        sea_sqnastikuga(Math.Abs(CType(chkSqnastikuga.Checked, Short)))
    End Sub

    Private Sub chkLiitsqnaga_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLiitsqnaga.CheckedChanged
        sea_liitsqna(Math.Abs(CType(chkLiitsqnaga.Checked, Short)))
    End Sub

    Private Sub chkTuletusega_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTuletusega.CheckedChanged
        sea_tuletusega(Math.Abs(CType(chkTuletusega.Checked, Short)))
    End Sub

    Private Sub chkMarkSqna_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMarkSqna.CheckedChanged
        sea_marksqna(Math.Abs(CType(chkMarkSqna.Checked, Short)))
    End Sub


    ''' <summary>
    ''' Each radio handler stores its index without looking at Checked. The value is read at the
    ''' next synthesis or analysis.
    ''' </summary>
    Private Sub radSisekood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSisekood.CheckedChanged
        vkKujuIndex = 0
    End Sub

    Private Sub radVorminimi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radVorminimi.CheckedChanged
        vkKujuIndex = 1
    End Sub

    Private Sub radKlaarkood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radKlaarkood.CheckedChanged
        vkKujuIndex = 2
    End Sub

    Private Sub radFSkood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFSkood.CheckedChanged
        vkKujuIndex = 3
    End Sub

    Private Sub tsmiQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for a text file, its code page and an output file, then writes either text or XML
    ''' output. The table and text are cleared and the text box is brought forward first. Cancelling
    ''' any dialog stops there, and choosing the input file as the output does nothing.
    ''' </summary>
    Private Sub tsmiAva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiAva.Click

        lvTulemus.Clear()

        txtTulemus.Text = String.Empty
        slWorking.Text = String.Empty

        txtTulemus.BringToFront()
        ctlOnFront = "txtTulemus"
        btnBringToFront.Text = "Tabelina"

        OpenDialog.Filter = "Kõik failid (*.*)|*.*|Tekstifailid (*.txt)|*.txt"
        OpenDialog.FilterIndex = 2
        OpenDialog.Title = "Vali tekstifail ..."
        OpenDialog.Multiselect = False
        OpenDialog.FileName = String.Empty
        Dim dr As Windows.Forms.DialogResult = OpenDialog.ShowDialog()
        If (dr <> Windows.Forms.DialogResult.OK) Then Exit Sub

        Dim frDlg As New frmDlgGetEncoding
        frDlg.propFileName = OpenDialog.FileName
        dr = frDlg.ShowDialog()
        If (dr <> Windows.Forms.DialogResult.OK) Then Exit Sub

        Dim encCPNr As Integer

        SaveDialog.Filter = "Tekstifailid (*.out)|*.out|XML failid (*.xml)|*.xml"
        SaveDialog.Title = "Vali väljundfail ..."
        SaveDialog.FilterIndex = 1
        ' The default output name is the input's file name with its last extension replaced:
        ' "notes.txt" gives "notes.out", and "README" without a dot gives "README.out".
        Dim eelmineFailiTekst As String = OpenDialog.FileName.Substring(OpenDialog.FileName.LastIndexOf("\") + 1)
        Dim punktiKoht As Integer = eelmineFailiTekst.LastIndexOf(".")
        If (punktiKoht < 0) Then punktiKoht = eelmineFailiTekst.Length
        SaveDialog.FileName = eelmineFailiTekst.Substring(0, punktiKoht) & ".out"

        dr = SaveDialog.ShowDialog()
        If (dr <> Windows.Forms.DialogResult.OK) Then Exit Sub

        ' The two paths are compared as exact strings.
        If OpenDialog.FileName = SaveDialog.FileName Then Exit Sub

        encCPNr = frDlg.propCPNr

        Dim kuvaFile As String = String.Empty

        ' The filter index decides both the status prefix and the writer: 1 is text and 2 is XML.
        If (SaveDialog.FilterIndex = 2) Then
            kuvaFile &= "XML väljund: "
        ElseIf (SaveDialog.FilterIndex = 1) Then
            kuvaFile &= "Tekstiväljund: "
        End If
        kuvaFile &= SaveDialog.FileName

        slWorking.Text = kuvaFile

        If (SaveDialog.FilterIndex = 2) Then
            saveToXML(OpenDialog.FileName, SaveDialog.FileName, encCPNr)
        ElseIf (SaveDialog.FilterIndex = 1) Then
            saveToOutText(OpenDialog.FileName, SaveDialog.FileName, encCPNr)
        End If

    End Sub

    ''' <summary>
    ''' Analyses every space-separated token of inFile and writes three lines per token to outFile:
    ''' "#:) ", the token, and the analysis followed by a blank line. When liides is True, the
    ''' counts, the timing and the tokens whose analysis repeated a line are reported in the text
    ''' box.
    ''' </summary>
    Private Sub saveToOutText(ByVal inFile As String, ByVal outFile As String, ByVal encCPNr As Integer)
        Dim tm As Date = Now

        Me.Enabled = False

        ' The output is created, or overwritten, before the Try.
        Dim srfOUT As New StreamWriter(outFile, False, System.Text.Encoding.UTF8)
        ' The files are closed and the form enabled again even when the run fails.
        Dim srfIN As StreamReader = Nothing
        Dim tsp As TimeSpan
        Dim eri_sõnad As Int64 = 0
        Dim tähtedekoond As Int64 = 0
        Dim kordusegaSõnad As SortedList
        Try

            If (liides = True) Then
                txtTulemus.Text = "Väljundi leiate failist """ & outFile & """" & vbCrLf
                txtTulemus.Refresh()
            End If

            ' An unknown code page throws inside the Try, so the Finally still closes the output
            ' and re-enables the form.
            Dim analüüsiVastusCP As Encoding = System.Text.Encoding.GetEncoding(encCPNr)

            ' With byte order mark detection on, a BOM in the file takes precedence over the
            ' chosen code page; Peek makes the reader read its first block.
            srfIN = New StreamReader(inFile, analüüsiVastusCP, True)
            srfIN.Peek()

            Dim sqnaOLD As String
            ' Progress adds each trimmed line's character count to a start of -1 and divides by
            ' the file size in bytes. Example: lines totalling 499 characters in a 1000-byte file
            ' give 100 * 498 / 1000 = 49.8, shown as 50.
            Dim liikuvFailiPositsioon As Int64 = -1
            ' eelmineTühik is the index of the previous space. It starts at -1 so that the first
            ' token begins at index 0, and it returns to -1 after each line's last token, where
            ' tühik is -1.
            Dim eelmineTühik As Int64 = -1
            Dim sqna As String
            Dim tühik As Int64

            tühik = 0
            sqna = String.Empty

            Dim reaLõpus As Boolean = False
            Dim analüüsiKood As String

            Dim fil As New IO.FileInfo(inFile)
            Dim txtMaxLen As Int64 = fil.Length()

            ProgressBar.Value = ProgressBar.Minimum

            Dim analüüsiLubaSümbolid As Short
            Dim analüüsiAlusTagastus As String
            Dim KordusSLst As SortedList

            analüüsiLubaSümbolid = 4096
            analüüsiAlusTagastus = New String(vbNullChar, analüüsiLubaSümbolid)
            kordusegaSõnad = New SortedList

            While Not srfIN.EndOfStream
                sqnaOLD = srfIN.ReadLine().Trim
                ' After collapsing, tokens are separated by single spaces, and only an empty line
                ' produces an empty token.
                sqnaOLD = Regex.Replace(sqnaOLD, "\s+", " ").Trim
                reaLõpus = False
                liikuvFailiPositsioon += sqnaOLD.Length

                If (liides = True) Then ProgressBar.Value = CInt(100 * liikuvFailiPositsioon / txtMaxLen)

                While True
                    ' Example for "ab cd": the first pass finds the space at 2 and takes "ab", and
                    ' the second pass finds none from index 3 on and takes "cd" as the line end.
                    tühik = sqnaOLD.IndexOf(" ", CInt(eelmineTühik + 1))
                    If (tühik = -1) Then
                        sqna = sqnaOLD.Substring(eelmineTühik + 1)
                        reaLõpus = True
                    Else
                        sqna = sqnaOLD.Substring(eelmineTühik + 1, tühik - eelmineTühik - 1)
                    End If
                    If (sqna.Length > 0) Then
                        eri_sõnad += 1
                        tähtedekoond += sqna.Length

                        Mid(analüüsiAlusTagastus, 1) = sqna
                        ' The NUL after the token is needed because the buffer is reused. Example:
                        ' if the buffer starts with "abcdef", writing "ab" alone would leave
                        ' "abcdef" to be analysed.
                        Mid(analüüsiAlusTagastus, sqna.Length + 1, 1) = vbNullChar

                        ' Repeated result lines are checked per token, and a token is added to
                        ' kordusegaSõnad once, however many lines repeat. Empty pieces are not
                        ' skipped here, so two empty lines also count as a repeat.
                        KordusSLst = New SortedList

                        Try
                            analyys(analüüsiAlusTagastus, analüüsiLubaSümbolid - 1)
                            analüüsiKood = Trim0(analüüsiAlusTagastus).Trim()
                            For Each väljundSõne As String In analüüsiKood.Split(vbCr)
                                If (KordusSLst.ContainsKey(väljundSõne)) Then 'No duplicates !
                                    If (kordusegaSõnad.ContainsKey(sqna) = False) Then
                                        kordusegaSõnad.Add(sqna, 1)
                                    End If
                                Else
                                    KordusSLst.Add(väljundSõne, 1)
                                End If

                            Next
                        Catch ex As SEHException
                            Dim sAna_Error As String = New String(vbNullChar, analüüsiLubaSümbolid)

                            getExceptionData(sAna_Error)

                            If (liides = True) Then
                                txtTulemus.Text &= vbCrLf & "Analüüsi võimetus: '" & sqna & "'; " & ex.GetType().Name & ": " & ex.Message & ", data='" & Trim0(sAna_Error) & "'"
                            End If
                            ' In either failure path the output record gets only this short error
                            ' text, while the full message goes to the text box.
                            analüüsiKood = "Analüüsi võimetus: '" & sqna & "'"
                            ana_reset()
                        Catch ex As Exception
                            If (liides = True) Then
                                txtTulemus.Text &= vbCrLf & "Analüüsi võimetus: '" & sqna & "'; " & ex.GetType().Name & ": " & ex.Message
                            End If
                            analüüsiKood = "Analüüsi võimetus: '" & sqna & "'"
                        End Try

                        ' The record is written for every non-empty token, including failed ones.
                        srfOUT.WriteLine("#:) ")
                        srfOUT.WriteLine(sqna)
                        srfOUT.WriteLine(analüüsiKood & vbCrLf)

                        eelmineTühik = tühik
                    End If
                    If reaLõpus = True Then Exit While

                End While
            End While

            If (liides = True) Then
                ProgressBar.Value = ProgressBar.Maximum
            End If
        Finally
            srfOUT.Close()
            If srfIN IsNot Nothing Then srfIN.Close()

            Me.Enabled = True
        End Try


        ' This runs only when the loop ended normally; an exception passes through the Finally and
        ' skips the report.
        tsp = Now.Subtract(tm)
        If (liides = True) Then
            ' The average and the rate are Double divisions, so with no tokens the average is 0 /
            ' 0 and shows as NaN.
            txtTulemus.Text &= vbCrLf & "Analüüsitud " & eri_sõnad & " sõnavormi keskmise pikkusega " & String.Format("{0:F1} tähte sõnavormis.", tähtedekoond / eri_sõnad)
            txtTulemus.Text &= vbCrLf & "Aega kulus " & String.Format("{0}h, {1}m, {2}s", tsp.Hours, tsp.Minutes, tsp.Seconds) & String.Format(" ({0:F1} sõnavormi sekundis).", eri_sõnad / tsp.TotalSeconds)

            ' The tokens are listed in SortedList key order.
            If kordusegaSõnad.Count > 0 Then
                txtTulemus.Text &= vbCrLf & vbCrLf & "IDENTSED analüüsi väljundi read olid sõnades:"
                For Each analüüsiSõna As String In kordusegaSõnad.Keys
                    txtTulemus.Text &= vbCrLf & analüüsiSõna
                Next
            End If

            txtTulemus.Text &= vbCrLf

            MsgBox("OK..." & vbCrLf & String.Format("{0}h, {1}m, {2}s", tsp.Hours, tsp.Minutes, tsp.Seconds))

            ' The bar returns to its minimum only after the message box is closed.
            ProgressBar.Value = ProgressBar.Minimum

            txtTulemus.Focus()
            txtTulemus.Select(0, 0)
        End If

    End Sub

End Class
