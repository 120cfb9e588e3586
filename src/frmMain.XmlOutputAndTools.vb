' Converts a text file into morphologically analysed XML, and also holds the main form's smaller
' tool handlers. saveToXML reads the whole file and splits it into paragraphs, sentences and
' words. It passes each word's letters through EstonianMorphology.analyys in a reused fixed-size
' buffer, writes nested dok, P, L and S elements with mg analysis groups, and then reports counts
' and timing in txtTulemus. The stress and syllabification buttons analyse the single word in
' txtSqnaOld and fill both lvTulemus and txtTulemus, and btnBringToFront chooses which of the two
' is in front. saveMyData and getMyData keep the word, check boxes and vkKujuIndex as one
' marker-separated setting and must agree on field order.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the XML for inFile into outFile, decoding the input with code page encCPNr unless the
    ''' reader finds a byte order mark. Results, per-word analysis failures and the closing
    ''' statistics are appended to txtTulemus.
    ''' </summary>
    Private Sub saveToXML(inFile As String, outFile As String, encCPNr As Integer)

        Dim failiSuurus As Long
        Dim kodeering As Encoding
        Dim outText As String
        Dim allPars As String

        Dim algus As DateTime
        ' Start time for the duration shown in the final report and in the message box.
        algus = Now()

        Enabled = False

        outText = "Väljundi leiate failist " + Chr(34) + outFile + Chr(34) + vbNewLine
        ' Refresh paints the output path now, because the loop below runs on the UI thread and the
        ' box would otherwise not repaint until the run ends.
        txtTulemus.Text = outText
        txtTulemus.Refresh()

        ' alates 2.3 loen tervikuna ja lause jagan tükkideks (ka sellisteks, nagu "No." ja tekst lisatakse kohe alguses (loogiline vaheldus))
        Dim lnTeksti As String
        Dim lõike As Integer
        ' Sorted set of words whose analysis returned the same line twice; its keys are listed
        ' alphabetically in the final report.
        Dim kordusegaSõnad As SortedList
        Dim lauseTükid() As String
        Dim täheNr As Short
        Dim tükiNr As Integer
        Dim sõnaNr As Integer
        Dim sõnu As Integer
        Dim puhvriPikkus As Short
        Dim lauseTükk As String
        Dim sfReader As StreamReader = Nothing
        Dim tekstiPikkus As Integer
        Dim loetud As Integer
        Dim kestus As TimeSpan
        Dim analüüs As String
        Dim analüüsiPuhver As String
        Dim exc As System.Runtime.InteropServices.SEHException
        Dim veaPuhver As String
        Dim lauseid As Integer

        ' vormideArv counts tokens that contain at least one letter and vormiPikkusSumma sums
        ' their letter counts; the report divides the two to get the average word length.
        Dim vormideArv As Integer
        vormideArv = 0
        Dim vormiPikkusSumma As Integer
        vormiPikkusSumma = 0

        ' The files are closed and the form enabled again even when the run fails.
        Dim otXML As Xml.XmlTextWriter = Nothing
        Try
            Dim sisendFail As New IO.FileInfo(inFile) ' failistik otse välja pikkus
            failiSuurus = sisendFail.Length
            ' The limit is 2^30 bytes; leaving here still passes through Finally, where both the
            ' reader and the writer are still Nothing.
            If failiSuurus > 1073741824 Then '' 1 M = 1048576   1 G = 1073741824
                ' Teeme MsgBox hoiatuse ja ei tee midagi -
                MsgBox("Fail liiga suur, tükelda ( < 1 GB) osadeks!", MsgBoxStyle.Critical, "Teksti XML-väljund")
                Enabled = True
                Exit Sub
            End If

            kodeering = Encoding.GetEncoding(encCPNr)

            ' With detectEncodingFromByteOrderMarks set to True, a BOM in the file overrides the
            ' code page passed in.
            sfReader = New StreamReader(inFile, kodeering, True)

            otXML = New Xml.XmlTextWriter(outFile, Encoding.UTF8)
            With otXML
                .Formatting = Xml.Formatting.Indented

                .WriteStartDocument()
                .WriteStartElement("dok")
                .WriteAttributeString("xmlns", xmlSchemaFuncs.schemaUri)
                ' xml:space="preserve" marks whitespace in content as significant, such as the
                ' trailing space kept in each t element.
                .WriteAttributeString("xml:space", "preserve")
                ' In VB CInt(True) is -1, so Math.Abs turns each check box into 1 or 0; these
                ' attributes record the analyser options in force for the run.
                .WriteAttributeString("tuletusega", Math.Abs(CInt(chkTuletusega.Checked)))
                .WriteAttributeString("liitsqnaga", Math.Abs(CInt(chkLiitsqnaga.Checked)))
                .WriteAttributeString("sqnastikuga", Math.Abs(CInt(chkSqnastikuga.Checked)))
                .WriteAttributeString("vkkuju", EstonianMorphology.vkKujuIndex) ' indexist
                .WriteAttributeString("schemaVer", "1.0")

                ' Vajalikud esilekutsuda
                puhvriPikkus = 4096
                ' One buffer serves every word: the word is written into its start and analyys
                ' returns its result in the same string.
                analüüsiPuhver = New String(vbNullChar, puhvriPikkus)

                allPars = sfReader.ReadToEnd()
                ' Runs of CRLF collapse to one, so blank lines add no extra breaks; text separated
                ' only by a lone LF or CR is not split here and stays in one paragraph.
                allPars = System.Text.RegularExpressions.Regex.Replace(allPars, "(?:\r\n)+", vbCrLf)
                kordusegaSõnad = New SortedList
                tekstiPikkus = allPars.Length
                loetud = 0

                ProgressBar.Value = ProgressBar.Minimum

                lõike = 0
                lauseid = 0
                sõnu = 0

                ' jrgmise is True when the current L must stay open so that the next sentence
                ' piece continues it; each piece sets it and the next piece reads it.
                Dim jrgmise As Boolean
                jrgmise = False

                Dim sõnaRead As SortedList

                ' Each line with non-whitespace content becomes one P; whitespace-only lines are
                ' skipped.
                For Each lnTeksti In System.Text.RegularExpressions.Regex.Split(allPars, vbCrLf)
                    If lnTeksti.Trim.Length > 0 Then
                        .WriteStartElement("P")
                        lõike += 1 '' loomulikult <P>
                        ' lnTeksti = tühikutest ja tabulaatoritest puhastada
                        lnTeksti = System.Text.RegularExpressions.Regex.Replace(lnTeksti, "\s+", " ")

                        ' jagame lause tükkideks märkide järgi, veidi soengut märkides
                        lauseTükid = System.Text.RegularExpressions.Regex.Split(lnTeksti, "([\.\!\?]\s)")

                        ' siin ainult lause sisu, iga tükk suunatakse analüsaatorisse juba
                        For tükiNr = 0 To lauseTükid.GetUpperBound(0) Step 2
                            ' Because the split pattern captures its delimiter, even indices hold
                            ' text and odd ones hold the punctuation with its space: "Tere. Kuidas
                            ' läheb? Hästi" gives "Tere", ". ", "Kuidas läheb", "? ", "Hästi". The
                            ' loop therefore steps by 2 and glues each delimiter back on. A final
                            ' "." with no space after it stays inside the text piece.
                            lauseTükk = String.Empty
                            If lauseTükid(tükiNr).Length > 0 Then
                                ' A new L opens only if the previous piece closed its sentence;
                                ' otherwise this piece's words join the L that is still open.
                                If Not jrgmise Then
                                    .WriteStartElement("L")
                                    lauseid += 1
                                End If

                                lauseTükk = lauseTükid(tükiNr)

                                ' liigendame trükimärgi (kui on) lauses
                                If tükiNr < lauseTükid.GetUpperBound(0) Then
                                    lauseTükk += lauseTükid(tükiNr + 1)
                                End If
                                loetud += lauseTükk.Length
                                ' Both counts are characters, but loetud counts pieces after
                                ' whitespace was collapsed, so the bar can stop short of full; it is
                                ' set full after the loop.
                                ProgressBar.Value = 100.0 * loetud / tekstiPikkus

                                ' sõnavormi selekteerimine (splitimisega) - sõna võib olla taga või ees teiste märkidega
                                ' (tavaliselt trükimärkidega) - ei tunne igat võimalikku diakriitikaga sümbolit
                                Dim sõnaTükid() As String
                                ' Because whitespace is already collapsed, words land at even
                                ' indices and single spaces at odd ones: "läheb? " gives "läheb?",
                                ' " ", "", and the trailing empty piece is skipped.
                                sõnaTükid = System.Text.RegularExpressions.Regex.Split(lauseTükk, "(\s)")

                                ' iga sõnavormi analüüsitud väljundi parsimine vahi lõikes
                                Dim sonvorm, sv As String
                                For sõnaNr = 0 To sõnaTükid.GetUpperBound(0) Step 2
                                    sonvorm = String.Empty
                                    sv = String.Empty
                                    If sõnaTükid(sõnaNr).Length > 0 Then
                                        sonvorm = sõnaTükid(sõnaNr)
                                        ' sv keeps only letters, so "läheb?" is analysed as
                                        ' "läheb", while the t element below keeps the original
                                        ' token.
                                        For täheNr = 0 To CShort(sonvorm.Length - 1)
                                            If Char.IsLetter(sonvorm(täheNr)) Then
                                                sv += sonvorm(täheNr)
                                            End If
                                        Next
                                        ' trükimärgi liimine sõnavormi külge - trükimärgid jäävad lauses sõnadest eraldi
                                        If sõnaNr < sõnaTükid.GetUpperBound(0) Then
                                            ' The following space is appended so that the t texts
                                            ' of a sentence join back into its collapsed text.
                                            sonvorm += sõnaTükid(sõnaNr + 1)
                                        End If

                                        ' Every token gets an S with a t, but only tokens with
                                        ' letters get analysis; a lone "-" yields an S holding
                                        ' just its t.
                                        .WriteStartElement("S")
                                        sõnu += 1

                                        If sv.Length > 0 Then ' on sõnavorm
                                            vormideArv += 1
                                            vormiPikkusSumma += sv.Length

                                            ' This overwrites only the start of the reused buffer and
                                            ' puts a null after the word, so leftover text from the
                                            ' previous call ends there. The last slot stays free
                                            ' because analyys is given puhvriPikkus - 1.
                                            Mid$(analüüsiPuhver, 1) = sv
                                            Mid$(analüüsiPuhver, sv.Length + 1, 1) = vbNullChar
                                            sõnaRead = New SortedList
                                            ' A failure inside the native analyser arrives as
                                            ' SEHException and is handled by the first Catch. That
                                            ' clause must stay before the general one, since the
                                            ' first matching clause wins.
                                            Try
                                                EstonianMorphology.analyys(analüüsiPuhver, puhvriPikkus - 1)
                                                analüüs = EstonianMorphology.Trim0(analüüsiPuhver).Trim

                                                ' The analysis comes back as lines separated by CR.
                                                ' sõnaRead is new for each word, so a repeated line is
                                                ' written once and the word is listed in kordusegaSõnad for the
                                                ' final report.
                                                For Each lRead As String In _
                                                        analüüs.Split(vbCr)
                                                    ' Duplicates are detected on the raw line, before
                                                    ' its whitespace is collapsed below.
                                                    If sõnaRead.ContainsKey(lRead) Then ' kontroll identsete kohta, s.t. sama morfoloogiaga, aga erinev alg- ja lõpptrükimärgiga
                                                        '' pool sõnavorme on identsed, poolel ainult märgid on erinevad (erisuste lisamine, sellest polegi morfoloogilist infot vaja)
                                                        '' mark only once
                                                        If Not kordusegaSõnad.ContainsKey(sv) Then
                                                            kordusegaSõnad.Add(sv, 1)
                                                        End If
                                                    Else
                                                        sõnaRead.Add(lRead, 1)
                                                        ' kuna on leitud omaette eri vormid, siis suruda need outXML-sse >>>> write XML
                                                        lRead = Regex.Replace(lRead, "\s+", " ").Trim
                                                        ' Lines starting with "#" produce no mg; a line
                                                        ' starting with "###" ends this word's analysis
                                                        ' through Exit Try, so any lines after it are
                                                        ' ignored.
                                                        If Not lRead.StartsWith("#") Then

                                                            Dim lVorm() As String
                                                            ' A line needs at least five space-separated fields,
                                                            ' the fifth containing an underscore; fields 2, 3
                                                            ' and 4 each lose their first character. A shorter
                                                            ' line throws before <mg> is opened, and the general
                                                            ' Catch then ends this word.
                                                            lVorm = lRead.Split(" "c)
                                                            Dim lgTüüp() As String
                                                            ' Example: if the fifth field is "xA_B", the first
                                                            ' character is dropped and the rest splits into mt
                                                            ' "A" and sl "B"; anything after a second underscore
                                                            ' is not used.
                                                            lgTüüp = lVorm(4).Substring(1).Split("_"c)
                                                            Dim sõnaliik As String = lgTüüp(1)

                                                            ' Each distinct analysis line yields one mg holding
                                                            ' m and a grg with vk, sl and mt, in that order.
                                                            .WriteStartElement("mg")
                                                            ' panen terviku sees
                                                            .WriteElementString("m", lVorm(3).Substring(1))

                                                            ' vormigrammatiline info
                                                            .WriteStartElement("grg")
                                                            .WriteElementString("vk", lVorm(2).Substring(1))
                                                            ' sõnaliik
                                                            .WriteElementString("sl", sõnaliik)
                                                            ' muuttüüp
                                                            .WriteElementString("mt", lgTüüp(0))

                                                            .WriteEndElement() ' </grg>
                                                            .WriteEndElement() ' </mg>
                                                        ElseIf lRead.StartsWith("###") Then
                                                            Exit Try
                                                        End If
                                                    End If
                                                Next lRead
                                            Catch exc
                                                ' A fresh buffer receives the native side's error
                                                ' detail, and ana_reset is called before the loop
                                                ' moves on to the next word.
                                                veaPuhver = New String(vbNullChar, puhvriPikkus)
                                                EstonianMorphology.getExceptionData(veaPuhver)
                                                outText = "Analüüsi võimetus: '" + sv + "'; " + exc.GetType.Name + ": " + exc.Message + ", data='" + EstonianMorphology.Trim0(veaPuhver) + "'"
                                                txtTulemus.Text += vbNewLine + outText + vbNewLine
                                                EstonianMorphology.ana_reset()
                                            Catch ex As Exception
                                                ' Other exceptions, including index errors from
                                                ' short lines, are logged without calling ana_reset.
                                                outText = "Analüüsi võimetus: '" + sv + "'; " + ex.GetType.Name + ": " + ex.Message
                                                txtTulemus.Text += vbNewLine + outText + vbNewLine
                                            End Try
                                        End If
                                        ' The t element comes after the mg groups inside S, and it
                                        ' is written even when the analysis failed.
                                        .WriteElementString("t", sonvorm)
                                        .WriteEndElement() ' </S>
                                    End If
                                Next
                                ' trükimärgi järgi jagamise lahutamine, JUHUL.., kui edasi tuleb lause, seega vaja seda kontrollida või mitte
                                If tükiNr < lauseTükid.GetUpperBound(0) Then
                                    ' Whenever tükiNr is below the upper bound, tükiNr+2 also exists,
                                    ' because a capture split always yields a piece after each
                                    ' delimiter, possibly an empty one.
                                    If lauseTükid(tükiNr + 1).StartsWith(".") Then
                                        ' After a period, a following piece that starts lower-case
                                        ' continues the sentence: "Ta tuli kl. kaks" splits at
                                        ' "kl. ", and "kaks" is lower-case, so both pieces stay in
                                        ' one L. An empty following piece ends the sentence.
                                        If lauseTükid(tükiNr + 2).Length > 0 Then
                                            If System.Char.IsLower(lauseTükid(tükiNr + 2)(0)) Then ' kui suur, siis algab lause
                                                jrgmise = True
                                            Else
                                                ' järgmine tükk on täht - KUI eelmine on punkt, siis pole veel punkt vaja jagada
                                                ' sarnaselt: Ott T.; siis on ka "Dr. Prof." jne. - ei ole lause, kui järgnev täht on suur ja esimene täht on suur(tud)
                                                If System.Text.RegularExpressions.Regex.IsMatch(lauseTükk, "(\p{Lu}\p{Ll}{0,3}\.)+\s$") Then
                                                    ' The pattern tests the end of the current piece for
                                                    ' capitalised abbreviations, meaning a capital, up
                                                    ' to three lower-case letters, a period and a space.
                                                    ' "Vt. " matches, so the capitalised piece after it
                                                    ' joins the same L, while "Ta tuli. " does not
                                                    ' match, so a new sentence starts.
                                                    jrgmise = True
                                                Else
                                                    ' järgmine tükk on täht - SUUR - ja lause lõpetatud
                                                    jrgmise = False
                                                End If
                                            End If
                                        Else
                                            jrgmise = False
                                        End If
                                    Else ' punkt puudu
                                        ' Pieces ending in "!" or "?" always close their sentence.
                                        jrgmise = False
                                    End If
                                Else
                                    ' The last piece of a line always closes its L. jrgmise only
                                    ' becomes True when a non-empty piece follows, so no L stays
                                    ' open across a P end.
                                    jrgmise = False
                                End If
                                If Not jrgmise Then
                                    .WriteEndElement() ' </L>
                                End If
                            End If

                        Next tükiNr
                        .WriteEndElement() ' </P>
                    End If
                Next
                .WriteEndElement() ' </dok>
                .WriteEndDocument()
            End With
            ' Reached only after the whole text was written; if an exception escapes the loop, the
            ' report below is skipped and the exception goes to the caller.
            ProgressBar.Value = ProgressBar.Maximum
        Finally
            If otXML IsNot Nothing Then otXML.Close()
            If sfReader IsNot Nothing Then sfReader.Close()
            Enabled = True
        End Try

        ' kestus is taken after both files are closed, so closing and flushing count toward the
        ' time.
        kestus = Now().Subtract(algus)
        ' In VB "/" is floating-point division: 120 letters over 25 word forms prints 4.8.
        txtTulemus.Text += vbNewLine + "Analüüsitud " + CStr(vormideArv) + _
            " sõnavormi keskmise pikkusega " + String.Format("{0:F1} tähte sõnavormis.", vormiPikkusSumma / vormideArv)
        ' TotalSeconds includes fractions, so 5000 forms in 12.5 seconds prints 400.0 forms per
        ' second.
        txtTulemus.Text += vbNewLine + "Aega kulus " + _
            String.Format("{0}h, {1}m, {2}s", kestus.Hours, kestus.Minutes, kestus.Seconds) + _
            String.Format("; ({0:F1} sõnavormi sekundis).", vormideArv / kestus.TotalSeconds)
        txtTulemus.Text += vbNewLine + String.Format("XML: {0} lõiku, {1} lauset, {2} sõna.", lõike, lauseid, sõnu) + vbNewLine
        ' The keys come out in SortedList order, so the repeated words are listed alphabetically.
        If kordusegaSõnad.Count > 0 Then
            txtTulemus.Text += vbNewLine + "IDENTSED analüüsi väljundi read olid sõnades:"
            For Each voti As String In kordusegaSõnad.Keys
                txtTulemus.Text += vbNewLine + voti
            Next
        End If
        MsgBox("OK..." + vbNewLine + String.Format("{0}h, {1}m, {2}s", kestus.Hours, kestus.Minutes, kestus.Seconds))

        ProgressBar.Value = ProgressBar.Minimum
        txtTulemus.Focus()
        ' Puts the caret at the start of the report text instead of the end left by the appends.
        txtTulemus.Select(0, 0)
    End Sub

    Private Sub slWorking_TextChanged(sender As Object, e As EventArgs) Handles slWorking.TextChanged
        ' Refresh repaints the status strip at once, so new label text shows even while a long
        ' handler keeps the UI thread busy.
        ssMain.Refresh()
    End Sub

    Private Sub tsmiErandid_Click(sender As Object, e As EventArgs) Handles tsmiErandid.Click
        Dim erandidForm As New frmErandid
        Dim drAns As DialogResult
        drAns = erandidForm.ShowDialog
        ' The program restarts only when the dialog returns OK; any other result keeps the current
        ' session.
        If drAns = Windows.Forms.DialogResult.OK Then Application.Restart()
    End Sub

    Private Sub tsmiProgrammist_Click(sender As Object, e As EventArgs) Handles tsmiProgrammist.Click
        With New aboutBelviTor
            ' Both buttons are made visible before the dialog is shown modally.
            .OKButton.Visible = True
            .btnProgramHistory.Visible = True
            .ShowDialog()
        End With
    End Sub

    Private Sub tsmiAnaXMLOutput_Click(sender As Object, e As EventArgs) Handles tsmiAnaXMLOutput.Click
        Dim anaXMLOutputForm As New frmAnaXMLOutput
        anaXMLOutputForm.ShowDialog()
    End Sub

    Private Sub btnBringToFront_Click(sender As Object, e As EventArgs) Handles btnBringToFront.Click
        ' An empty setting counts as the text view being in front, so the first click shows the
        ' table. The button caption names the view the next click will bring forward, and the
        ' choice is saved to settings.
        If String.IsNullOrEmpty(ctlOnFront) Or ctlOnFront = "txtTulemus" Then
            lvTulemus.BringToFront()
            ctlOnFront = "lvTulemus"
            btnBringToFront.Text = "Tekstina"
        ElseIf ctlOnFront = "lvTulemus" Then
            txtTulemus.BringToFront()
            ctlOnFront = "txtTulemus"
            btnBringToFront.Text = "Tabelina"
        End If
        My.Settings.ctlOnFront = ctlOnFront
        My.Settings.Save()
    End Sub

    Private Sub btnVälted_Click(sender As Object, e As EventArgs) Handles btnVälted.Click
        Dim sqna As String
        sqna = txtSqnaOld.Text.Trim
        If sqna.Length = 0 Then Exit Sub
        slWorking.Text = String.Empty
        Dim puhasSõna As String
        ' Characters matching mitteTähedPtrn are removed before analysis, while the text output
        ' starts with the word as typed.
        puhasSõna = Regex.Replace(sqna, EstonianMorphology.mitteTähedPtrn, String.Empty)
        Dim vältega As String
        ' The result holds variants separated by "|", and each variant is a lemma, then a space,
        ' then a type tail.
        vältega = getValtegaSqna(puhasSõna)
        lvTulemus.Clear()
        lvTulemus.Columns.Add("Nr")
        lvTulemus.Columns.Add("Lemma")
        lvTulemus.Columns.Add("Muuttüüp")
        lvTulemus.Columns.Add("Sõnaliik")
        Dim iIndeks As Integer
        iIndeks = 0
        Dim lvL As ListViewItem
        Dim tühik As Integer
        Dim osad() As String
        Dim sLemma As String
        Dim tüübid As String
        Dim tüübiosad() As String
        Dim muuttüübid As String
        Dim sõnaliigid As String
        Dim väljundTekst As String
        väljundTekst = sqna + vbNewLine + vältega '' sisend esiteoseks
        For Each lemma As String In vältega.Split("|"c)
            iIndeks += 1
            lvL = New ListViewItem(iIndeks)
            sLemma = lemma
            tüübid = String.Empty
            ' The last space divides lemma from tail, so a lemma with spaces stays whole: "aa bb
            ' A_B" gives lemma "aa bb" and tail "A_B". A variant without a space fills only the Nr
            ' and Lemma columns.
            tühik = lemma.LastIndexOf(" ")
            If tühik > -1 Then
                sLemma = lemma.Substring(0, tühik).Trim
                tüübid = lemma.Substring(tühik + 1).Trim
            End If
            lvL.SubItems.Add(sLemma)
            If tühik > -1 Then
                tüübiosad = tüübid.Split(parTüübiEraldajad)
                muuttüübid = String.Empty
                sõnaliigid = String.Empty
                ' Each part needs an "_". The code before it joins the Muuttüüp column, separated
                ' by "~" if the whole tail holds "~", otherwise by "?" if it holds "?", and with
                ' no separator if it holds neither. The code after it is added once to sõnaliigid.
                For Each tüübiosa As String In tüübiosad
                    osad = tüübiosa.Split("_"c)
                    If muuttüübid.Length > 0 Then
                        If tüübid.IndexOf("~") > -1 Then
                            muuttüübid += "~"
                        ElseIf tüübid.IndexOf("?") > -1 Then
                            muuttüübid += "?"
                        End If
                    End If
                    ' Example: if the tail splits into "A_X" and "B_X" and contains "~", Muuttüüp
                    ' becomes "A~B" and sõnaliigid becomes "X".
                    muuttüübid += osad(0)
                    ' Contains tests substrings, so a code already inside sõnaliigid as part of a
                    ' longer code is not added again.
                    If Not sõnaliigid.Contains(osad(1)) Then
                        sõnaliigid += osad(1)
                    End If
                Next
                lvL.SubItems.Add(muuttüübid)
                ' getSõnaLiik receives all the collected codes joined without separators.
                lvL.SubItems.Add(getSõnaLiik(sõnaliigid))
            End If
            lvTulemus.Items.Add(lvL)
        Next
        txtTulemus.Text = väljundTekst + vbNewLine
        lvTulemus.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        slWorking.Text = "Vältetuvastus: """ + sqna + """: " + CStr(iIndeks) + " variant(i)."
    End Sub

    Private Sub btnSilbitus_Click(sender As Object, e As EventArgs) Handles btnSilbitus.Click
        Dim sqna As String
        sqna = txtSqnaOld.Text.Trim
        If sqna.Length = 0 Then Exit Sub
        slWorking.Text = String.Empty
        Dim puhasSõna As String
        puhasSõna = Regex.Replace(sqna, EstonianMorphology.mitteTähedPtrn, String.Empty)

        Dim sBuff As String
        Dim ret As Integer
        sBuff = New String(vbNullChar, 1024)
        ' silbitus fills sBuff with variants separated by "|", and ret appears in the status line
        ' as the variant count.
        ret = EstonianMorphology.silbitus(puhasSõna, sBuff)
        Dim resLine As String
        resLine = EstonianMorphology.Trim0(sBuff).Trim

        lvTulemus.Clear()
        lvTulemus.Columns.Add("Nr")
        lvTulemus.Columns.Add("Silbitus")
        lvTulemus.Columns.Add("Silpe")
        lvTulemus.Columns.Add("Tähti")
        Dim iIndeks As Integer
        iIndeks = 0
        Dim lvL As ListViewItem
        Dim väljad() As String
        Dim tulemusTekst As String

        tulemusTekst = sqna
        For Each silbiVariant As String In resLine.Split("|"c)
            tulemusTekst += vbNewLine + silbiVariant
            iIndeks += 1
            lvL = New ListViewItem(iIndeks)
            ' Each variant needs at least three ";"-separated fields, which fill Silbitus, Silpe
            ' and Tähti in that order.
            väljad = silbiVariant.Split(";"c)
            lvL.SubItems.Add(väljad(0))
            lvL.SubItems.Add(väljad(1))
            lvL.SubItems.Add(väljad(2))
            lvTulemus.Items.Add(lvL)
        Next
        txtTulemus.Text = tulemusTekst + vbNewLine
        lvTulemus.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        ' The status line repeats the raw result string as well as the count.
        slWorking.Text = "Silbitus: """ + sqna + """: " + resLine + ", " + CStr(ret) + " variant(i)."
    End Sub

    Private Sub tsmiDeleteIndexes_Click(sender As Object, e As EventArgs) Handles tsmiDeleteIndexes.Click
        Dim fFailid() As String
        ' Every *.ndx and *.srt file in the program folder is deleted. saveMyData runs first, so
        ' the typed word and options are stored before the restart.
        fFailid = Directory.GetFiles(Application.StartupPath, "*.ndx")
        For Each fNimi As String In fFailid
            File.Delete(fNimi)
        Next
        fFailid = Directory.GetFiles(Application.StartupPath, "*.srt")
        For Each fNimi As String In fFailid
            File.Delete(fNimi)
        Next
        saveMyData()
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Stores eight fields joined by MarkerEnd: the word, six check box states as "True"/"False",
    ''' and vkKujuIndex. getMyData reads them by position, so both methods must change together.
    ''' </summary>
    Private Sub saveMyData()
        Dim kSqns As String
        kSqns = txtSqnaOld.Text.Trim
        kSqns += EstonianMorphology.MarkerEnd + chkSisendiMärgid.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + chkVäljundiMärgid.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + chkTuletusega.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + chkLiitsqnaga.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + chkSqnastikuga.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + chkMarkSqna.Checked.ToString
        kSqns += EstonianMorphology.MarkerEnd + CStr(EstonianMorphology.vkKujuIndex)
        My.Settings.lastData = kSqns
        My.Settings.Save()
    End Sub

    Private Sub getMyData()
        Dim kSqns As String
        kSqns = My.Settings.lastData.ToString.Trim
        If kSqns.Length > 0 Then
            Dim abSqns() As String
            ' MarkerEnd is used here as a single separator character.
            abSqns = kSqns.Split(New [Char]() {EstonianMorphology.MarkerEnd})
            ' An upper bound above 6 means at least eight fields; a shorter or empty setting
            ' leaves every control unchanged, and fields beyond the eighth are ignored.
            If abSqns.GetUpperBound(0) > 6 Then
                txtSqnaOld.Text = abSqns(0)
                ' CBool parses the "True"/"False" text that saveMyData wrote.
                chkSisendiMärgid.Checked = CBool(abSqns(1))
                chkVäljundiMärgid.Checked = CBool(abSqns(2))
                chkTuletusega.Checked = CBool(abSqns(3))
                chkLiitsqnaga.Checked = CBool(abSqns(4))
                chkSqnastikuga.Checked = CBool(abSqns(5))
                chkMarkSqna.Checked = CBool(abSqns(6))
                EstonianMorphology.vkKujuIndex = Short.Parse(abSqns(7))
                ' Values 0 to 3 each check one of four radio buttons; any other value is kept in
                ' vkKujuIndex but checks none of them.
                If EstonianMorphology.vkKujuIndex = 0 Then
                    radSisekood.Checked = True
                ElseIf EstonianMorphology.vkKujuIndex = 1 Then
                    radVorminimi.Checked = True
                ElseIf EstonianMorphology.vkKujuIndex = 2 Then
                    radKlaarkood.Checked = True
                ElseIf EstonianMorphology.vkKujuIndex = 3 Then
                    radFSkood.Checked = True
                End If
            End If
        End If
    End Sub

End Class
