Imports System.Text
Imports System.Xml

Public Class TextFileTests

    ''' <summary>
    ''' Two lines, 12 tokens; with trailing punctuation counted as letters, the tokens have 59
    ''' characters, so the expected average is 59/12 ≈ 4.9. "väga" is the only non-ASCII word and
    ''' shows whether the encoding was read right.
    ''' </summary>
    Private Const tekst As String = "Kala ujub. Dr. Raud laulis kalale, ja väga" & vbCrLf & _
                                    "xyzq laulab raudteele. teed"

    Private Shared Function sisend(ByVal kaust As String) As String
        Dim fail As String = Path.Combine(kaust, "tekst.txt")
        ' Written as UTF-8 without a byte order mark.
        File.WriteAllText(fail, tekst, New UTF8Encoding(False))
        Return fail
    End Function

    <Fact>
    Public Sub Ava_TekstiväljundValitudKoodilehega()
        Dim kaust As String = Ui.Kaust()
        Dim väljund As String = Path.Combine(kaust, "tekst.out")
        Dim eelvaated As New List(Of String)
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   ' Responders in the order the windows appear: open dialog, encoding choice,
                   ' save dialog with file type 1, then the closing message box.
                   Ui.Vasta(Ui.Fail(f.OpenDialog, sisend(kaust)),
                            Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d)
                                                                          ' The preview at index 2 lacks "väga" and the one at
                                                                          ' index 1 contains it; index 1 stays selected for
                                                                          ' the analysis.
                                                                          d.cbEncodings.SelectedIndex = 2
                                                                          eelvaated.Add(d.tbTekst.Text)
                                                                          d.cbEncodings.SelectedIndex = 1
                                                                          eelvaated.Add(d.tbTekst.Text)
                                                                          d.OK_Button.PerformClick()
                                                                      End Sub),
                            Ui.Fail(f.SaveDialog, väljund, 1),
                            Ui.Teade())
                   f.tsmiAva.PerformClick()
                   ' Zero remaining responders shows that every expected window appeared and was
                   ' answered.
                   Assert.Equal(0, Ui.Vastamata)
                   Assert.Contains(String.Format("Analüüsitud 12 sõnavormi keskmise pikkusega {0:F1} tähte", 59 / 12), f.txtTulemus.Text)
                   Assert.EndsWith("IDENTSED analüüsi väljundi read olid sõnades:" & vbCrLf & "teed" & vbCrLf, f.txtTulemus.Text)
               End Sub)
        Assert.DoesNotContain("väga", eelvaated(0))
        Assert.Contains("väga", eelvaated(1))
        ' Line endings are normalised so the expectations hold with either CRLF or LF.
        Dim tulemus As String = File.ReadAllText(väljund).Replace(vbCrLf, vbLf)
        ' Each token gets a "#:) " line, the raw token with its punctuation, then its analysis
        ' lines.
        Assert.StartsWith("#:) " & vbLf & "Kala" & vbLf & "Kala =kala+0  (SgN  >kala !01_S" & vbLf, tulemus)
        Assert.Contains("#:) " & vbLf & "kalale," & vbLf & "kalale, =kala+le  (SgAll  >kala !01_S" & vbLf & vbLf, tulemus)
        Assert.Contains("#:) " & vbLf & "xyzq" & vbLf & "### xyzq" & vbLf, tulemus)
    End Sub

    <Fact>
    Public Sub Ava_XmlVäljundLõikudeLausetegaJaSõnadega()
        Dim kaust As String = Ui.Kaust()
        Dim väljund As String = Path.Combine(kaust, "tekst.xml")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Ui.Vasta(Ui.Fail(f.OpenDialog, sisend(kaust)),
                            Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d) d.OK_Button.PerformClick()),
                            Ui.Fail(f.SaveDialog, väljund, 2),
                            Ui.Teade())
                   f.tsmiAva.PerformClick()
                   Assert.Equal(0, Ui.Vastamata)
                   Assert.Contains("XML: 2 lõiku, 3 lauset, 12 sõna.", f.txtTulemus.Text)

                   ' Lukus väljundfail: sisend suletakse ja aken on jälle kasutatav.
                   Dim lukus As String = Path.Combine(kaust, "lukus.xml")
                   ' FileShare.None makes the program's write to lukus.xml fail; the IOException
                   ' comes back out of PerformClick.
                   Using lukk As New FileStream(lukus, FileMode.Create, FileAccess.Write, FileShare.None)
                       Ui.Vasta(Ui.Fail(f.OpenDialog, sisend(kaust)),
                                Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d) d.OK_Button.PerformClick()),
                                Ui.Fail(f.SaveDialog, lukus, 2))
                       Assert.Throws(Of IOException)(Sub() f.tsmiAva.PerformClick())
                   End Using
                   Assert.True(f.Enabled)
                   ' Rewriting the input would throw if the program still held it open, so this
                   ' checks that the input was closed.
                   sisend(kaust)
               End Sub)
        Dim dok As New XmlDocument
        dok.Load(väljund)
        Dim ns As New XmlNamespaceManager(dok.NameTable)
        ' XPath needs a prefix bound to the schema namespace; "m" is used below.
        ns.AddNamespace("m", belviTor.xmlSchemaFuncs.schemaUri)
        Assert.Equal("1.0", dok.DocumentElement.GetAttribute("schemaVer"))
        ' Each m:L is a sentence, rebuilt from its tokens' m:t texts with their trailing spaces:
        ' the break after "ujub." splits a sentence, the line break starts a new paragraph, and
        ' "Dr." splits nothing.
        Assert.Equal("Kala ujub. |Dr. Raud laulis kalale, ja väga|xyzq laulab raudteele. teed",
                     String.Join("|", dok.SelectNodes("/m:dok/m:P/m:L", ns).Cast(Of XmlNode).Select(Function(l) String.Concat(l.SelectNodes("m:S/m:t", ns).Cast(Of XmlNode).Select(Function(t) t.InnerText)))))
        Dim kalale As XmlNode = dok.SelectSingleNode("//m:S[m:t = 'kalale, ']", ns)
        ' The union returns nodes in document order: lemma, form, then the grg children for part
        ' of speech and type.
        Assert.Equal("kala|SgAll|S|01", String.Join("|", kalale.SelectNodes("m:mg/m:m | m:mg/m:grg/*", ns).Cast(Of XmlNode).Select(Function(n) n.InnerText)))
        Assert.Equal(3, dok.SelectNodes("//m:S[m:t = 'teed']/m:mg", ns).Count)
        ' The unknown word has no analysis groups at all.
        Assert.Equal(0, dok.SelectNodes("//m:S[m:t = 'xyzq ']/m:mg", ns).Count)
    End Sub

    <Fact>
    Public Sub Käsurealt_TeisendabUtf8JaLõpetabPuuduvaFailigaAvabAkna()
        Dim kaust As String = Ui.Kaust()
        Dim väljund As String = Path.Combine(kaust, "tekst.out")
        ' Two command-line arguments, input and output, each quoted in case the temp path contains
        ' spaces.
        Dim programm As New ProcessStartInfo("mono", "belviTor.exe """ & sisend(kaust) & """ """ & väljund & """") With {.UseShellExecute = False}
        Using p As Process = Process.Start(programm)
            Assert.True(p.WaitForExit(60000))
        End Using
        ' The analysed "väga" shows the UTF-8 input was decoded correctly.
        Assert.Contains("#:) " & vbLf & "väga" & vbLf & "väga =väga+0  (ID  >väga !41_D", File.ReadAllText(väljund).Replace(vbCrLf, vbLf))

        programm.Arguments = "belviTor.exe """ & Path.Combine(kaust, "puudub.txt") & """ """ & väljund & "2"""
        Using p As Process = Process.Start(programm)
            ' With a missing input, the program is still running after 5 s, so it is killed and
            ' must not have created the second output.
            Assert.False(p.WaitForExit(5000))
            p.Kill()
        End Using
        Assert.False(File.Exists(väljund & "2"))
    End Sub

    <Fact>
    Public Sub Ava_LoobumineVõiSamaFailEiKirjutaMidagi()
        Dim kaust As String = Ui.Kaust()
        Dim fail As String = sisend(kaust)
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   ' One encoding responder is reused; each queued copy is consumed separately.
                   Dim ok = Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d) d.OK_Button.PerformClick())
                   Ui.Vasta(Ui.Fail(f.OpenDialog, Nothing))
                   f.tsmiAva.PerformClick()
                   Ui.Vasta(Ui.Fail(f.OpenDialog, fail), Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d) d.Cancel_Button.PerformClick()))
                   f.tsmiAva.PerformClick()
                   Ui.Vasta(Ui.Fail(f.OpenDialog, fail), ok, Ui.Fail(f.SaveDialog, Nothing))
                   f.tsmiAva.PerformClick()
                   ' The output path equals the input, so nothing may be written: the folder still
                   ' holds only the input, unchanged.
                   Ui.Vasta(Ui.Fail(f.OpenDialog, fail), ok, Ui.Fail(f.SaveDialog, fail, 1))
                   f.tsmiAva.PerformClick()
                   Assert.Equal(0, Ui.Vastamata)
                   Assert.Equal(String.Empty, f.txtTulemus.Text)
               End Sub)
        Assert.Equal(New String() {fail}, Directory.GetFiles(kaust))
        Assert.Equal(tekst, File.ReadAllText(fail))
    End Sub

End Class
