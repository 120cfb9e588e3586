Imports System.Xml.Xsl
Imports System.Xml.XPath

Public Class XmlViewerTests

    ''' <summary>Analüüsi XML Fail → Ava kaudu.</summary>
    Private Shared Function xmlFail(ByVal f As belviTor.frmMain, ByVal kaust As String) As String
        Dim tekst As String = Path.Combine(kaust, "tekst.txt")
        Dim xml As String = Path.Combine(kaust, "tekst.xml")
        File.WriteAllText(tekst, "Kala ujub. Raud laulis kalale." & vbCrLf & "xyzq teed laulab", New Text.UTF8Encoding(False))
        Ui.Vasta(Ui.Fail(f.OpenDialog, tekst),
                 Ui.Dialoog(Of belviTor.frmDlgGetEncoding)(Sub(d) d.OK_Button.PerformClick()),
                 Ui.Fail(f.SaveDialog, xml, 2),
                 Ui.Teade())
        f.tsmiAva.PerformClick()
        Return xml
    End Function

    ''' <summary>Tööriistad → Analüüsi XML väljund; tegevus töötab avatud aknas.</summary>
    Private Shared Sub vaatur(ByVal f As belviTor.frmMain, ByVal tegevus As Action(Of belviTor.frmAnaXMLOutput))
        Dim tehtud As Boolean = False
        Ui.Vasta(Ui.Dialoog(Of belviTor.frmAnaXMLOutput)(Sub(d)
                                                            Try
                                                                tegevus(d)
                                                                tehtud = True
                                                            Finally
                                                                d.Close()
                                                            End Try
                                                        End Sub))
        f.tsmiAnaXMLOutput.PerformClick()
        Assert.True(tehtud)
    End Sub

    Private Shared Sub ava(ByVal d As belviTor.frmAnaXMLOutput, ByVal xml As String)
        Ui.Vasta(Ui.Fail(Global.belviTor.My.MyProject.Forms.frmMain.OpenDialog, xml))
        d.tsBtnOpenXMLFile.PerformClick()
    End Sub

    ''' <summary>Brauserile antud leht (DocumentStream).</summary>
    Private Shared Function leht(ByVal d As belviTor.frmAnaXMLOutput) As String
        Dim voog As Stream = CType(Ui.Väli(d.wb, GetType(WebBrowser), "data"), Stream)
        voog.Position = 0
        Return New StreamReader(voog).ReadToEnd
    End Function

    ''' <summary>Päringu leht vormi enda teisenduse ja tingimustega, nagu btnSearch_Click selle teeb.</summary>
    Private Shared Function päringuLeht(ByVal d As belviTor.frmAnaXMLOutput, ByVal xml As String) As String
        Dim argumendid As New XsltArgumentList
        argumendid.AddExtensionObject(belviTor.xmlSchemaFuncs.alScriptUri, New belviTor.ConditionHighlighter(CType(Ui.Väli(d, d.GetType, "slTingimused"), SortedList)))
        Dim kirjutaja As New StringWriter
        CType(Ui.Väli(d, d.GetType, "XSLTQuery"), XslCompiledTransform).Transform(New XPathDocument(xml).CreateNavigator, argumendid, kirjutaja)
        Return kirjutaja.ToString
    End Function

    <Fact>
    Public Sub Avamine_LoendabNäitabTekstiJaTäidabMenüü()
        Dim kaust As String = Ui.Kaust()
        Dim skeemita As String = Path.Combine(kaust, "skeemita.xml")
        File.WriteAllText(skeemita, "<dok xmlns=""" & belviTor.xmlSchemaFuncs.schemaUri & """><P/></dok>")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Dim xml As String = xmlFail(f, kaust)
                   vaatur(f, Sub(d)
                                 ava(d, skeemita)
                                 Assert.False(d.cbOutElement.Enabled)
                                 Assert.Equal(0, d.cmsElemsMenu.Items.Count)

                                 ava(d, xml)
                                 Assert.Equal(String.Format("XML: 2 lõiku; 3 lauset; 8 sõna, neist {0:P0} üheselt analüüsitud.", 0.5), d.slInfo.Text)
                                 Assert.Equal(11, d.cmsElemsMenu.Items.Count)
                                 Assert.Equal("<lemma>", d.lblElemsMenu.Text)
                                 Dim analüüsitud As String = leht(d)
                                 Assert.Contains("<span style=""color:brown"" anaVariandid=""kala SgN S 01; kala SgG S 01; kala SgP S 01"">Kala </span>", analüüsitud)
                                 Assert.Contains("<span style=""color:red"">ujub. </span>", analüüsitud)
                                 d.tsBtnPuhasTekst.PerformClick()
                                 Assert.Contains("<p>Kala ujub. Raud laulis kalale.</p>", leht(d))
                             End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub Otsing_TingimusXPathJaEsiletõstetudVasted()
        Dim kaust As String = Ui.Kaust()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Dim xml As String = xmlFail(f, kaust)
                   vaatur(f, Sub(d)
                                 Ui.Vasta(Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 Assert.Equal("Määra kõigepealt XML fail!", Ui.Teated.Last)

                                 ava(d, xml)
                                 d.tbValue.Text = "KA*"
                                 d.btnSearch.PerformClick()
                                 Assert.StartsWith("m:dok/m:P/m:L[m:S/m:mg/m:m[starts-with(translate(., concat('KA", d.tbXPath.Text)
                                 Assert.Contains("m:dok/m:P/m:L/m:S/m:mg/m:m - (?i)(^(\W)*K(\W)*A)", d.tbXPath.Text)
                                 Dim leitud As String = päringuLeht(d, xml)
                                 Assert.Contains("[<span class='e0'>ka</span>laSgAllS01]", leitud)
                                 Assert.DoesNotContain("xyzq", leitud)

                                 d.chkCaseInsensitive.Checked = False
                                 d.btnSearch.PerformClick()
                                 Assert.DoesNotContain("<p>", päringuLeht(d, xml))

                                 d.tbValue.Text = "§. = 'tee'"
                                 d.btnSearch.PerformClick()
                                 Assert.StartsWith("m:dok/m:P/m:L[m:S/m:mg/m:m[. = 'tee']]", d.tbXPath.Text)
                                 leitud = päringuLeht(d, xml)
                                 Assert.Contains("teed <span class=""mg"">[teeSgPS26]", leitud)
                                 Assert.DoesNotContain("Kala", leitud)

                                 d.tbValue.Text = "=NULL"
                                 d.btnSearch.PerformClick()
                                 Assert.StartsWith("m:dok/m:P/m:L[not(m:S/m:mg/m:m)]", d.tbXPath.Text)

                                 d.tbValue.Text = "*"
                                 d.cbOutElement.SelectedIndex = 0
                                 d.btnSearch.PerformClick()
                                 leitud = päringuLeht(d, xml)
                                 Assert.Equal(2, leitud.Split(New String() {"<p>"}, StringSplitOptions.None).Length - 1)
                                 Assert.DoesNotContain("e0'", leitud)
                             End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub TingimusPuhastusJaLegend()
        Dim kaust As String = Ui.Kaust()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Dim xml As String = xmlFail(f, kaust)
                   vaatur(f, Sub(d)
                                 ava(d, xml)
                                 ' Nupp on vormil peidetud; näidatakse, et seda saaks vajutada.
                                 d.btnLisaTingimus.Visible = True
                                 d.tbValue.Text = "kala"
                                 d.btnLisaTingimus.PerformClick()
                                 Assert.Equal("m:dok/m:P/m:L/m:S/m:mg/m:m[. = 'kala']", d.tbXPath.Text)
                                 Assert.Equal(String.Empty, d.tbValue.Text)
                                 d.btnPuhasta.PerformClick()
                                 Assert.Equal(String.Empty, d.tbXPath.Text)

                                 Dim legend As String = Nothing
                                 Ui.Vasta(Ui.Dialoog(Of belviTor.frmDlgTextLegend)(Sub(l)
                                                                                      legend = l.lblMitmene.Text
                                                                                      l.OK_Button.PerformClick()
                                                                                  End Sub))
                                 d.tsBtnTextLegend.PerformClick()
                                 Assert.StartsWith("pruun", legend)
                             End Sub)
               End Sub)
    End Sub
End Class
