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
        ' Set only after the action finishes without throwing, so the assertion below also fails
        ' when the viewer window never opened and the action never ran.
        Dim tehtud As Boolean = False
        Ui.Vasta(Ui.Dialoog(Of belviTor.frmAnaXMLOutput)(Sub(d)
                                                            Try
                                                                tegevus(d)
                                                                tehtud = True
                                                            Finally
                                                                ' Closing in Finally lets the modal window return
                                                                ' even when an assertion inside the action throws;
                                                                ' otherwise the PerformClick below would not return.
                                                                d.Close()
                                                            End Try
                                                        End Sub))
        f.tsmiAnaXMLOutput.PerformClick()
        Assert.True(tehtud)
    End Sub

    ''' <summary>
    ''' Opens an XML file in an already shown viewer; the file answer is registered on the main
    ''' form's OpenDialog, the dialog the viewer's open button is expected to use.
    ''' </summary>
    Private Shared Sub ava(ByVal d As belviTor.frmAnaXMLOutput, ByVal xml As String)
        Ui.Vasta(Ui.Fail(Global.belviTor.My.MyProject.Forms.frmMain.OpenDialog, xml))
        d.tsBtnOpenXMLFile.PerformClick()
    End Sub

    ''' <summary>Brauserile antud leht (DocumentStream).</summary>
    Private Shared Function leht(ByVal d As belviTor.frmAnaXMLOutput) As String
        ' The page is read from the WebBrowser's data field through Ui.Väli; the position is
        ' rewound to 0 so the whole page is read regardless of any earlier reads of the stream.
        Dim voog As Stream = CType(Ui.Väli(d.wb, GetType(WebBrowser), "data"), Stream)
        voog.Position = 0
        Return New StreamReader(voog).ReadToEnd
    End Function

    ''' <summary>Päringu leht vormi enda teisenduse ja tingimustega, nagu btnSearch_Click selle teeb.</summary>
    Private Shared Function päringuLeht(ByVal d As belviTor.frmAnaXMLOutput, ByVal xml As String) As String
        Dim argumendid As New XsltArgumentList
        ' Binds a ConditionHighlighter over the form's own slTingimused list under alScriptUri, so
        ' scr: calls in the compiled query resolve the same way as in the form's search.
        argumendid.AddExtensionObject(belviTor.xmlSchemaFuncs.alScriptUri, New belviTor.ConditionHighlighter(CType(Ui.Väli(d, d.GetType, "slTingimused"), SortedList)))
        Dim kirjutaja As New StringWriter
        CType(Ui.Väli(d, d.GetType, "XSLTQuery"), XslCompiledTransform).Transform(New XPathDocument(xml).CreateNavigator, argumendid, kirjutaja)
        Return kirjutaja.ToString
    End Function

    ''' <summary>
    ''' Opens three prepared files and one analysed file in turn and checks the statistics line, the
    ''' element menu built from the schema, and the analysed and plain-text renderings of the page.
    ''' </summary>
    <Fact>
    Public Sub Avamine_LoendabNäitabTekstiJaTäidabMenüü()
        Dim kaust As String = Ui.Kaust()
        Dim skeemita As String = Path.Combine(kaust, "skeemita.xml")
        ' Has the right namespace but no schemaVer attribute, so the viewer should find no schema
        ' to build the element menu from.
        File.WriteAllText(skeemita, "<dok xmlns=""" & belviTor.xmlSchemaFuncs.schemaUri & """><P/></dok>")
        Dim vigane As String = Path.Combine(kaust, "vigane.xml")
        File.WriteAllText(vigane, "pole XML")
        ' P sisaldab L-i, mis sisaldab jälle P-d
        Dim ringiga As String = Path.Combine(kaust, "ringiga.xml")
        File.WriteAllText(ringiga, "<dok xmlns=""" & belviTor.xmlSchemaFuncs.schemaUri & """ schemaVer=""9""><P/></dok>")
        Dim ringSkeem As String = Path.Combine("xsd", "xmlOut_v9.xsd")
        ' Written into the relative xsd folder as version 9 to match schemaVer="9" in ringiga.xml;
        ' the schema makes P contain L, which may again contain P, so menu building must stop on
        ' the cycle.
        File.WriteAllText(ringSkeem, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns=""" & belviTor.xmlSchemaFuncs.schemaUri &
            """ targetNamespace=""" & belviTor.xmlSchemaFuncs.schemaUri & """ elementFormDefault=""qualified"">" &
            "<xs:element name=""dok""><xs:complexType><xs:sequence><xs:element ref=""P""/></xs:sequence><xs:attribute name=""schemaVer""/></xs:complexType></xs:element>" &
            "<xs:element name=""P""><xs:complexType><xs:sequence><xs:element name=""L""><xs:complexType><xs:sequence>" &
            "<xs:element ref=""P"" minOccurs=""0""/></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:schema>")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Dim xml As String = xmlFail(f, kaust)
                   vaatur(f, Sub(d)
                                 Ui.Vasta(Ui.Fail(f.OpenDialog, vigane), Ui.Teade())
                                 d.tsBtnOpenXMLFile.PerformClick()
                                 ' The parser's own XmlException text is what the viewer shows for
                                 ' a file that is not XML.
                                 Assert.StartsWith("Data at the root level is invalid.", Ui.Teated.Last)
                                 File.Delete(vigane)

                                 ava(d, skeemita)
                                 ' Without a schema the output element choice stays disabled and
                                 ' the element menu empty.
                                 Assert.False(d.cbOutElement.Enabled)
                                 Assert.Equal(0, d.cmsElemsMenu.Items.Count)

                                 Try
                                     ava(d, ringiga)
                                 Finally
                                     ' Deleted in Finally so a failing open does not leave the
                                     ' version 9 schema in the shared xsd folder.
                                     File.Delete(ringSkeem)
                                 End Try
                                 ' Four entries, the last being the repeated P, mean the path is
                                 ' followed once into the recursion and then stops.
                                 Assert.Equal(4, d.cmsElemsMenu.Items.Count)
                                 Assert.Equal("m:dok/m:P/m:L/m:P", d.cmsElemsMenu.Items(3).ToolTipText)

                                 ava(d, xml)
                                 ' Traced from the text: two lines give 2 paragraphs; "Kala
                                 ' ujub.", "Raud laulis kalale." and the unterminated third line
                                 ' give 3 sentences; 8 words in all, of which half are expected to
                                 ' be unambiguous, formatted with P0 in the current culture.
                                 Assert.Equal(String.Format("XML: 2 lõiku; 3 lauset; 8 sõna, neist {0:P0} üheselt analüüsitud.", 0.5), d.slInfo.Text)
                                 Assert.Equal(11, d.cmsElemsMenu.Items.Count)
                                 Assert.Equal("<lemma>", d.lblElemsMenu.Text)
                                 Dim analüüsitud As String = leht(d)
                                 ' A word with several analyses is shown brown with all its
                                 ' variants in anaVariandid.
                                 Assert.Contains("<span style=""color:brown"" anaVariandid=""kala SgN S 01; kala SgG S 01; kala SgP S 01"">Kala </span>", analüüsitud)
                                 Assert.Contains("<span style=""color:red"">ujub. </span>", analüüsitud)
                                 d.tsBtnPuhasTekst.PerformClick()
                                 ' Plain text mode drops the spans and prints the paragraph text
                                 ' as it was typed.
                                 Assert.Contains("<p>Kala ujub. Raud laulis kalale.</p>", leht(d))
                             End Sub)
               End Sub)
    End Sub

    ''' <summary>
    ''' Drives the search form: missing file, wildcard with and without case folding, raw XPath,
    ''' NULL, output element choice, invalid queries and escaping of regex characters.
    ''' </summary>
    <Fact>
    Public Sub Otsing_TingimusXPathJaEsiletõstetudVasted()
        Dim kaust As String = Ui.Kaust()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Dim xml As String = xmlFail(f, kaust)
                   vaatur(f, Sub(d)
                                 Ui.Vasta(Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 ' Searching before any file is loaded only reports a message.
                                 Assert.Equal("Määra kõigepealt XML fail!", Ui.Teated.Last)

                                 ava(d, xml)
                                 d.tbValue.Text = "KA*"
                                 d.btnSearch.PerformClick()
                                 ' With case folding on, "KA*" becomes a starts-with test on the
                                 ' translated lemma, and the generated XPath is shown in tbXPath.
                                 Assert.StartsWith("m:dok/m:P/m:L[m:S/m:mg/m:m[starts-with(translate(., concat('KA", d.tbXPath.Text)
                                 ' The highlight pattern allows non-word characters between
                                 ' letters, so "ka" inside the analysis string "kalaSgAllS01"
                                 ' still matches.
                                 Assert.Contains("m:dok/m:P/m:L/m:S/m:mg/m:m - (?i)(^(\W)*K(\W)*A)", d.tbXPath.Text)
                                 Dim leitud As String = päringuLeht(d, xml)
                                 Assert.Contains("[<span class='e0'>ka</span>laSgAllS01]", leitud)
                                 ' The third sentence has no word starting with ka, so it is left
                                 ' out of the result.
                                 Assert.DoesNotContain("xyzq", leitud)

                                 d.chkCaseInsensitive.Checked = False
                                 d.btnSearch.PerformClick()
                                 ' Case sensitive, uppercase KA matches no lemma, so no paragraph
                                 ' is produced.
                                 Assert.DoesNotContain("<p>", päringuLeht(d, xml))

                                 ' A leading § passes the rest as a raw predicate on the lemma
                                 ' element, as the XPath check below shows.
                                 d.tbValue.Text = "§. = 'tee'"
                                 d.btnSearch.PerformClick()
                                 Assert.StartsWith("m:dok/m:P/m:L[m:S/m:mg/m:m[. = 'tee']]", d.tbXPath.Text)
                                 leitud = päringuLeht(d, xml)
                                 Assert.Contains("teed <span class=""mg"">[teeSgPS26]", leitud)
                                 Assert.DoesNotContain("Kala", leitud)

                                 ' "=NULL" selects sentences that have no lemma at all, by
                                 ' negating the path.
                                 d.tbValue.Text = "=NULL"
                                 d.btnSearch.PerformClick()
                                 Assert.StartsWith("m:dok/m:P/m:L[not(m:S/m:mg/m:m)]", d.tbXPath.Text)

                                 d.tbValue.Text = "*"
                                 d.cbOutElement.SelectedIndex = 0
                                 d.btnSearch.PerformClick()
                                 leitud = päringuLeht(d, xml)
                                 ' Splitting on "<p>" gives one more piece than there are
                                 ' paragraphs, so 2 paragraphs came out, and "*" adds no highlight
                                 ' class.
                                 Assert.Equal(2, leitud.Split(New String() {"<p>"}, StringSplitOptions.None).Length - 1)
                                 Assert.DoesNotContain("e0'", leitud)

                                 ' Väljundüksus ise ei saa olla otsitav element.
                                 d.cbOutElement.SelectedIndex = 1
                                 ' Choosing a menu item is done by raising ItemClicked directly;
                                 ' an element that cannot be searched under the chosen output unit
                                 ' makes the search report "Eksitus ...", and the next click
                                 ' restores a valid element.
                                 Ui.Tõsta(d.cmsElemsMenu, "ItemClicked", New ToolStripItemClickedEventArgs(d.cmsElemsMenu.Items(2)))
                                 Ui.Vasta(Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 Assert.Equal("Eksitus ...", Ui.Teated.Last)
                                 Ui.Tõsta(d.cmsElemsMenu, "ItemClicked", New ToolStripItemClickedEventArgs(d.cmsElemsMenu.Items(5)))

                                 ' Vigane päring: kompileerimise ja teisenduse viga tuleb teatena.
                                 d.tbValue.Text = "§. =="
                                 Ui.Vasta(Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 ' A malformed predicate fails when the query is compiled, and the
                                 ' XPath parser's message is shown.
                                 Assert.StartsWith("Unexpected token", Ui.Teated.Last)
                                 d.tbValue.Text = "§scr:puudub(.)"
                                 Ui.Vasta(Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 ' An unknown scr: function fails only when the query is run, and
                                 ' the message names the function.
                                 Assert.Contains("puudub", Ui.Teated.Last)

                                 ' Märgid lähevad esiletõstu mustrisse otsitavate märkidena.
                                 d.tbValue.Text = "kala+"
                                 Ui.Teated.Clear()
                                 Ui.Vasta(Ui.Teade(DialogResult.Yes), Ui.Teade())
                                 d.btnSearch.PerformClick()
                                 ' Messages are cleared first so the count covers this search
                                 ' only.
                                 Assert.Equal(1, Ui.Teated.Count)
                                 ' The '+' is escaped in the highlight pattern, so it is matched
                                 ' as a character and not used as a regex quantifier.
                                 Assert.Contains("m:m - (^(\W)*k(\W)*a(\W)*l(\W)*a(\W)*\+(\W)*$)", d.tbXPath.Text)
                             End Sub)
               End Sub)
    End Sub

    ''' <summary>
    ''' Checks that markup characters in the XML text stay escaped in the query output instead of
    ''' becoming tags.
    ''' </summary>
    <Fact>
    Public Sub Otsing_TekstiMärgidJäävadTekstiks()
        Dim kaust As String = Ui.Kaust()
        Dim xml As String = Path.Combine(kaust, "märgid.xml")
        ' The lemma holds an ampersand and the following text an escaped <i> tag.
        File.WriteAllText(xml, "<dok xmlns=""" & belviTor.xmlSchemaFuncs.schemaUri & """ schemaVer=""1.0""><P><L><S><mg><m>a&amp;b</m></mg>" &
                          "<t>&lt;i&gt;x </t></S></L></P></dok>")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   vaatur(f, Sub(d)
                                 ava(d, xml)
                                 d.tbValue.Text = "*"
                                 d.btnSearch.PerformClick()
                                 Dim leitud As String = päringuLeht(d, xml)
                                 ' Both stay entity-encoded in the result, so the text is not
                                 ' turned into markup.
                                 Assert.Contains("&lt;i&gt;x <span class=""mg"">[a&amp;b]", leitud)
                                 d.tbValue.Text = "a&b"
                                 ' With symbols allowed, "a&b" is searched as written and
                                 ' highlighted inside the still-encoded lemma.
                                 d.chkUseSymbols.Checked = True
                                 d.btnSearch.PerformClick()
                                 Assert.Contains("[<span class='e0'>a&amp;b</span>]", päringuLeht(d, xml))
                             End Sub)
               End Sub)
    End Sub

    ''' <summary>
    ''' Covers adding a condition from the value box, clearing it, and the text legend dialog.
    ''' </summary>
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
                                 ' Adding a condition turns the value into an equality predicate
                                 ' on the lemma path and empties the value box.
                                 Assert.Equal("m:dok/m:P/m:L/m:S/m:mg/m:m[. = 'kala']", d.tbXPath.Text)
                                 Assert.Equal(String.Empty, d.tbValue.Text)
                                 d.btnPuhasta.PerformClick()
                                 Assert.Equal(String.Empty, d.tbXPath.Text)

                                 Dim legend As String = Nothing
                                 ' The legend dialog is answered by copying lblMitmene's text and
                                 ' then pressing OK, so the text is read while the dialog is still
                                 ' open.
                                 Ui.Vasta(Ui.Dialoog(Of belviTor.frmDlgTextLegend)(Sub(l)
                                                                                      legend = l.lblMitmene.Text
                                                                                      l.OK_Button.PerformClick()
                                                                                  End Sub))
                                 d.tsBtnTextLegend.PerformClick()
                                 ' Starts with the same brown used above for words with several
                                 ' analyses.
                                 Assert.StartsWith("pruun", legend)
                             End Sub)
               End Sub)
    End Sub
End Class
