' Turns an XML analysis output file into browsable HTML, reports word statistics for it, and runs
' regex-highlighted XPath searches over it. Form Load compiles the text transforms and loads
' query.xslt as an editable DOM. Opening a file scans it with a forward reader, loads the schema
' named by its schemaVer attribute, and only then sets xmlFail, which every later transform and
' search reads. A search builds an XPath filter and a regex phrase from the input box and writes
' the filter into the query DOM's apply-templates select. It then recompiles that DOM and runs it
' with slTingimused passed through an extension object.
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports System.IO

Public Class frmAnaXMLOutput
    ''' <summary>
    ''' The dialog object is shared with frmMain, so tsBtnOpenXMLFile_Click resets its filter, title
    ''' and file name before every use.
    ''' </summary>
    Private dlgOFD As OpenFileDialog = frmMain.OpenDialog ' Viide failidialoogile
    ''' <summary>
    ''' Stays empty until a file has been read and its schema loaded; btnSearch_Click refuses to run
    ''' while it is empty.
    ''' </summary>
    Private xmlFail As String = String.Empty ' Töödeldava XML faili nimi

    Private XSLTPuhasTekst As XslCompiledTransform
    Private XSLTTekst As XslCompiledTransform
    ''' <summary>
    ''' Rebuilt on every search from XSLTQueryDom, because the select expression changes each time.
    ''' </summary>
    Private XSLTQuery As XslCompiledTransform
    ''' <summary>
    ''' Edited in place by each search, so it always holds the last query's select attribute.
    ''' </summary>
    Private XSLTQueryDom As XmlDocument ' päringu XML esitus

    ''' <summary>
    ''' Keyed by element path (seldElemId); each value is one or more regex phrases joined with "|",
    ''' handed to ConditionHighlighter for the transform.
    ''' </summary>
    Private slTingimused As New SortedList ' XPath'i tingimuste nimekiri

    ' Otsinguvormi sisendkast, enter paneb otsingu tööle
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strWriter As StringWriter ' XSLT tulemus, kuhu väljastatakse otsingudokk

        If xmlFail = String.Empty Then
            MsgBox("Määra kõigepealt XML fail!", MsgBoxStyle.Critical, "Analüüsi XML väljund")
            Exit Sub
        End If

        Dim qry_arg As XsltArgumentList
        Dim func_Text As String
        Dim filter_String As String
        Dim tmp_String As String
        Dim xsl_Key_Name As String
        Dim phrase_String As String
        Dim is_Case As String
        Dim replaceString As String
        Dim symbol_Punc_String As String
        Dim replace_To_String As String
        Dim funct_String As String
        Dim msgBt As DialogResult
        Dim ext_P_Loop As Short
        Dim ext_Pts_Loop As Short
        Dim divPositions As String
        Dim prependix As String
        Dim appendix As String
        Dim temp_Parts_Array() As String
        Dim qryfilter As String
        Dim tmpConditions As String

        ' "." is the context node; it later replaces every queryFuncs.TUUM placeholder in the
        ' filter.
        xsl_Key_Name = "."
        ' Without symbol matching, surrounding blanks are trimmed; with it, the text is kept
        ' exactly, since spaces may be part of what is searched.
        If chkUseSymbols.Checked = False Then
            tmp_String = tbValue.Text.Trim ' Kui enam ei tohi olla
        Else
            tmp_String = tbValue.Text ' Ei tohi nullida
        End If

        symbol_Punc_String = String.Empty
        replace_To_String = String.Empty
        replaceString = String.Empty
        phrase_String = String.Empty

        ' "i" later becomes the inline regex option "(?i)" in front of the phrase.
        If chkCaseInsensitive.Checked = True Then
            is_Case = "i"
        Else
            is_Case = ""
        End If

        funct_String = "* "

        ' Four special inputs skip phrase building and leave phrase_String empty: "*" adds no
        ' predicate, an empty value matches empty text, "=NULL" is negated at the not() step
        ' below, and a leading "§" passes raw XPath, for example "§contains(., 'x')" giving
        ' "[contains(., 'x')]".
        If tmp_String = "*" Then ' Tühi päring
            filter_String = ""
        ElseIf tmp_String = "" Then ' Tühi väärtus
            filter_String = "[" & xsl_Key_Name & " = '']"
        ElseIf tmp_String = "=NULL" Then ' Nullväärtus K001-233
            filter_String = ""
        ElseIf tmp_String.StartsWith("§") Then
            filter_String = "[" & tmp_String.Substring(1) & "]"
        Else
            func_Text = tmp_String

            ' Runs of stars collapse to one, so "a**b" becomes "a*b" and the later Split gives no
            ' empty parts.
            func_Text = System.Text.RegularExpressions.Regex.Replace(func_Text, "\*+", "*") ' K001-71
            phrase_String = func_Text

            If chkCaseInsensitive.Checked = True Then
                func_Text = func_Text.ToLower
                replaceString = queryFuncs.getTransCase(func_Text, String.Empty)
            End If

            If chkUseSymbols.Checked = False Then
                If queryFuncs.checkForSymbols(func_Text, funct_String) = True Then
                    ' Answering anything but Yes ends the search before any list or query is
                    ' changed.
                    msgBt = CType(MsgBox("Otsitav tekst sisaldab mittetähti, kas jätkata?", _
                        MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Tekst: """ & tmp_String & """"), DialogResult)
                    If msgBt <> DialogResult.Yes Then
                        Exit Sub
                    End If
                End If

                func_Text = queryFuncs.removeSymbols(func_Text, funct_String)
                If chkCaseInsensitive.Checked = True Then
                    symbol_Punc_String = replaceString.ToUpper
                    replace_To_String = replaceString
                End If

                ' XPath translate deletes characters that have no counterpart in its third
                ' argument, so upper-case letters map to their lower-case pair while the symbols,
                ' the apostrophe and the double quote are dropped. The quotes go in through concat
                ' because a quote cannot sit inside the single-quoted literal.
                filter_String = "translate(" & queryFuncs.TUUM & ", " & _
                                "concat('" & symbol_Punc_String & _
                                             queryFuncs.symbolid & _
                                             "', ""'"", '""'), '" & _
                                             replace_To_String & "')"
            Else
                If chkCaseInsensitive.Checked = True Then
                    If replaceString.Length > 0 Then
                        symbol_Punc_String = replaceString.ToUpper
                        replace_To_String = replaceString

                        filter_String = "translate(" & queryFuncs.TUUM & ", '" & _
                                               symbol_Punc_String & "', '" & _
                                               replace_To_String & "')"
                    Else
                        filter_String = queryFuncs.TUUM
                    End If
                Else
                    filter_String = queryFuncs.TUUM
                End If
            End If

            ' After addFilter, every TUUM is swapped for "." and the result is bracketed, so it
            ' becomes a predicate on the relative step built below.
            filter_String = queryFuncs.addFilter(filter_String, func_Text)
            filter_String = Replace(filter_String, queryFuncs.TUUM, xsl_Key_Name)
            filter_String = "[" & filter_String & "]"

            prependix = String.Empty
            appendix = String.Empty

            If chkUseSymbols.Checked = False Then
                ' A leading or trailing star removes the anchor on that side. Example: "ma*" keeps
                ' "^" and drops "$", so text that only begins with "ma" also matches.
                If phrase_String.StartsWith("*") Then
                    phrase_String = phrase_String.Substring(1)
                Else
                    prependix = "^(\W)*"
                End If

                If phrase_String.EndsWith("*") Then
                    phrase_String = phrase_String.Substring(0, phrase_String.Length - 1)
                Else
                    appendix = "(\W)*$"
                End If

                temp_Parts_Array = phrase_String.Split("*"c)
                phrase_String = String.Empty

                ' Without symbols, non-letters may stand between any two letters, each character
                ' is escaped, and each *-separated part becomes one alternative. Example: "ma*ja" gives
                ' "(^(\W)*m(\W)*a|j(\W)*a(\W)*$)".
                For ext_P_Loop = 0 To CShort(temp_Parts_Array.GetUpperBound(0))
                    For ext_Pts_Loop = 0 To CShort(temp_Parts_Array(ext_P_Loop).Length - 1)
                        phrase_String = phrase_String & System.Text.RegularExpressions.Regex.Escape(temp_Parts_Array(ext_P_Loop)(ext_Pts_Loop))
                        If ext_Pts_Loop < temp_Parts_Array(ext_P_Loop).Length - 1 Then
                            phrase_String = phrase_String & "(\W)*"
                        End If
                    Next

                    If ext_P_Loop < temp_Parts_Array.GetUpperBound(0) Then
                        phrase_String = phrase_String & "|"
                    End If
                Next
            Else
                ' With symbols the parts are escaped whole, without gaps. Example: "ma" gives
                ' "(^ma$)" and "*ma*" gives "(ma)".
                If phrase_String.StartsWith("*") Then
                    phrase_String = phrase_String.Substring(1)
                Else
                    prependix = "^"
                End If

                If phrase_String.EndsWith("*") Then
                    phrase_String = phrase_String.Substring(0, phrase_String.Length - 1)
                Else
                    appendix = "$"
                End If

                temp_Parts_Array = phrase_String.Split("*"c)
                phrase_String = String.Empty

                For ext_P_Loop = 0 To CShort(temp_Parts_Array.GetUpperBound(0))
                    phrase_String = phrase_String & System.Text.RegularExpressions.Regex.Escape(temp_Parts_Array(ext_P_Loop))
                    If ext_P_Loop < temp_Parts_Array.GetUpperBound(0) Then
                        phrase_String = phrase_String & "|"
                    End If
                Next
            End If

            phrase_String = "(" & prependix & phrase_String & appendix & ")"
            ' With case-insensitivity, "(^ma$)" becomes "(?i)(^ma$)".
            If is_Case.Length > 0 Then
                phrase_String = "(?" & is_Case & ")" & phrase_String
            End If
        End If

        ' The list restarts on every search; btnPuhasta_Click clears it as well.
        slTingimused = New SortedList
        ' Value is the XPath path of the chosen output unit set up in form Load, for example the
        ' sentence path.
        Dim variantideParent As String = CType(cbOutElement.SelectedItem, listControlData.list_Control_Data).Value
        ' seldElemId must lie below the chosen output unit. The part after the parent path and its
        ' "/" becomes the relative step. Example: "p:dok/p:P/p:L/p:S" under "p:dok/p:P/p:L" gives
        ' "p:S". The unit itself, or an element above it, is a syntax error.
        If xmlSchemaFuncs.seldElemId.StartsWith(variantideParent & "/") = True Then
            divPositions = xmlSchemaFuncs.seldElemId.Substring(variantideParent.Length + 1)

            If slTingimused.ContainsKey(xmlSchemaFuncs.seldElemId) = False Then
                ' An existing key gets the phrase appended as another "|" alternative, unless it
                ' is already one of them.
                slTingimused.Add(xmlSchemaFuncs.seldElemId, phrase_String)
            Else
                tmpConditions = "|" & slTingimused.Item(xmlSchemaFuncs.seldElemId) & "|"
                If tmpConditions.IndexOf("|" & phrase_String & "|") < 0 Then
                    slTingimused.Item(xmlSchemaFuncs.seldElemId) = slTingimused.Item(xmlSchemaFuncs.seldElemId) & ("|" & phrase_String)
                End If
            End If

            ' Example: step "p:S" with filter "[. = '']" gives "p:dok/p:P/p:L[p:S[. = '']]". For
            ' "=NULL" the filter is empty, giving "p:dok/p:P/p:L[not(p:S)]", which selects the
            ' units with no such element.
            tmpConditions = divPositions & filter_String
            If tmp_String = "=NULL" Then
                tmpConditions = "not(" & tmpConditions & ")"
            End If
            qryfilter = variantideParent & "[" & tmpConditions & "]"
            ' tbXPath shows the query, then each list key in sorted key order with its phrases.
            tbXPath.Text = qryfilter & vbCrLf
            tbXPath.Text = tbXPath.Text & vbCrLf & "regAv:"
            For Each s As String In slTingimused.Keys
                tbXPath.Text &= vbCrLf & s & " - " & slTingimused.Item(s)
            Next
        Else
            MsgBox("Eksitus ...", MsgBoxStyle.Critical, "Päringu süntaks")
            Exit Sub
        End If

        ' Tee päringu XSLT ja uuenda XSLT päringu dokument -> Transformer
        Dim qryDok As XmlElement = CType(XSLTQueryDom.DocumentElement.SelectSingleNode(".//div[@id = 'divDok']/xsl:apply-templates", xmlSchemaFuncs.NamespaceManager), XmlElement)
        qryDok.SetAttribute("select", qryfilter)

        ' Sea päringu XSLTi argumendid ja kompiileeri see. A raw "§" predicate with a syntax error
        ' fails here, so compiling is inside the Try too.
        Try
            ' The edited DOM must be compiled again; the earlier XSLTQuery holds the previous
            ' select.
            XSLTQuery = New XslCompiledTransform
            XSLTQuery.Load(XSLTQueryDom)

            strWriter = New StringWriter ' Päringu tulemuse XSLT DOM     

            ' Viia otsitingimuste nimekiri XSLT'sse...
            Dim srcDok As XPathDocument = New XPathDocument(xmlFail)    ' Analüüsi XPath-dokument
            Dim srcNavig As XPathNavigator = srcDok.CreateNavigator     ' Analüüsi dokument

            qry_arg = New XsltArgumentList()
            ' XSLT'le kaasa anda otsingunimekiri
            ' Päringu teostamine
            Dim scrObj As Object = New ConditionHighlighter(slTingimused)
            ' The stylesheet reaches the highlighter through the namespace URI
            ' xmlSchemaFuncs.alScriptUri.
            qry_arg.AddExtensionObject(xmlSchemaFuncs.alScriptUri, scrObj)

            XSLTQuery.Transform(srcNavig, qry_arg, strWriter)
        Catch xsltEx As XsltException
            ' The null-conditional keeps this working when the exception has no inner exception.
            MsgBox(xsltEx.Message & vbCrLf & vbCrLf & xsltEx.InnerException?.Message)
            Exit Sub
        End Try

        ' A StringWriter still returns its text through ToString after Close.
        strWriter.Close()
        wb.DocumentText = strWriter.ToString
    End Sub

    ' Vali töödeldav XML fail
    Private Sub tsBtnOpenXMLFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnOpenXMLFile.Click
        ' The filter index is 1-based, so 1 selects the only filter, "*.xml".
        dlgOFD.Filter = "XML failid (*.xml)|*.xml"
        dlgOFD.FilterIndex = 1
        dlgOFD.Title = "Vali XML ..."
        dlgOFD.Multiselect = False
        ' Clearing FileName keeps the dialog from offering the name of the last selection.
        dlgOFD.FileName = String.Empty
        Dim dlgRes As DialogResult = dlgOFD.ShowDialog
        If dlgRes <> DialogResult.OK Then
            Exit Sub
        End If

        ' Loe faili skeemi versioon ja loenda lõigud, laused ja sõnad

        Dim xRead As XmlReader = XmlReader.Create(dlgOFD.FileName)
        Dim xmlSchVer As String = String.Empty
        Dim lõike As Integer = 0
        Dim lauseid As Integer = 0
        Dim sõnu As Integer = 0
        Dim mgArv As Integer = 0
        Dim üheseid As Integer = 0
        ' Elements are matched by Name, which includes any prefix, so only unprefixed dok, P, L, S
        ' and mg are counted. A file that is not well-formed XML is reported and not taken into use.
        Try
            While xRead.Read
                ' Exit While leaves only the attribute loop; the next Read moves on from the dok
                ' element.
                If xRead.Name = "dok" Then ' dok
                    If xRead.HasAttributes = True Then
                        While xRead.MoveToNextAttribute
                            If xRead.Name = "schemaVer" Then ' dok schemaVer attribuut
                                xmlSchVer = xRead.Value
                                Exit While
                            End If
                        End While
                    End If
                ElseIf xRead.Name = "P" Then
                    ' IsStartElement is false on closing tags, so each P, L or S is counted once.
                    If xRead.IsStartElement = True Then
                        lõike = lõike + 1
                    End If
                ElseIf xRead.Name = "L" Then
                    If xRead.IsStartElement Then
                        lauseid = lauseid + 1
                    End If
                ElseIf xRead.Name = "S" Then
                    If xRead.IsStartElement Then
                        sõnu = sõnu + 1
                    ElseIf xRead.NodeType = XmlNodeType.EndElement Then
                        ' mgArv counts the mg children of the current S. A word closing with exactly one
                        ' mg counts as unambiguous, and the count restarts for the next S.
                        If mgArv = 1 Then
                            üheseid = üheseid + 1
                        End If
                        mgArv = 0
                    End If
                ElseIf xRead.Name = "mg" Then
                    If xRead.IsStartElement Then
                        mgArv = mgArv + 1
                    End If
                End If
            End While
        Catch xmlEx As XmlException
            MsgBox(xmlEx.Message, MsgBoxStyle.Critical, "Analüüsi XML väljund")
            Exit Sub
        Finally
            xRead.Close()
        End Try

        ' A file without schemaVer is dropped silently; xmlFail and the display keep the previous
        ' file.
        If xmlSchVer.Length = 0 Then
            Exit Sub
        End If

        ' Example: schemaVer "2" gives "xsd\xmlOut_v2.xsd", resolved against the current
        ' directory.
        Dim theSchema As String = "xmlOut_v" & xmlSchVer & ".xsd"
        Dim dokSchema As XmlSchema

        Using xsdRead As New XmlTextReader("xsd\" & theSchema)
            ' With no validation handler, a schema error throws instead of being reported through
            ' events.
            dokSchema = XmlSchema.Read(xsdRead, Nothing)
        End Using

        Dim objElem As XmlSchemaElement
        Dim objSchSet As XmlSchemaSet = New XmlSchemaSet
        objSchSet.Add(dokSchema)
        ' Compiling fills dokSchema.Elements; the lookup of the dok declaration below depends on
        ' it.
        objSchSet.Compile()

        objElem = CType(dokSchema.Elements(New XmlQualifiedName("dok", xmlSchemaFuncs.schemaUri)), XmlSchemaElement)
        xmlSchemaFuncs.fillSchemaMenu(objElem, cmsElemsMenu, lblElemsMenu, tt)

        ' Set only after the schema menu is built; showAnaTekst reads this field, so it must
        ' follow.
        xmlFail = dlgOFD.FileName

        showAnaTekst()

        tsBtnText.Enabled = True
        tsBtnPuhasTekst.Enabled = True
        cbOutElement.Enabled = True
        ' Only the part after the last backslash is shown, for example "C:\a\b.xml" gives "b.xml".
        Text = "Analüüsi XML väljund: """ & xmlFail.Substring(xmlFail.LastIndexOf("\") + 1) & """"
        ' The share is üheseid / sõnu, for example 45 of 60 words shown as 75 %. With no S
        ' elements this is 0/0, a Double NaN, not an exception.
        slInfo.Text = String.Format("XML: {0} lõiku; {1} lauset; {2} sõna, neist {3:P0} üheselt analüüsitud.", lõike, lauseid, sõnu, üheseid / sõnu)
    End Sub

    ' Näita analüüsitud teksti
    Private Sub showAnaTekst()
        ' The transform writes into memory; the stream is rewound so wb reads it from the start,
        ' and wb_DocumentCompleted closes it.
        Dim memStr As MemoryStream = New MemoryStream
        Dim tekstDok As XPathDocument = New XPathDocument(xmlFail)
        Dim tekstNavig As XPathNavigator = tekstDok.CreateNavigator
        XSLTTekst.Transform(tekstNavig, Nothing, memStr)
        memStr.Position = 0

        wb.DocumentStream = memStr
    End Sub

    ' Puhas tekst
    Private Sub showPuhasTekst()
        ' Same steps as showAnaTekst, using the puhasTekst transform.
        Dim memStr As MemoryStream = New MemoryStream
        Dim tekstDok As XPathDocument = New XPathDocument(xmlFail)
        Dim tekstNavig As XPathNavigator = tekstDok.CreateNavigator
        XSLTPuhasTekst.Transform(tekstNavig, Nothing, memStr)
        memStr.Position = 0

        wb.DocumentStream = memStr
    End Sub

    ' Näita elementide menüüd
    Private Sub lblElemsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblElemsMenu.Click
        ' Point(0, Height) is the label's bottom-left corner, so the menu opens just below it.
        cmsElemsMenu.Show(lblElemsMenu, New Point(0, lblElemsMenu.Height))
    End Sub

    ' Loe klassi XSLT templated - puhas tekst, päring. Lisa valikule üksuste tasemed
    Private Sub frmAnaXMLOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        XSLTPuhasTekst = New XslCompiledTransform
        XSLTPuhasTekst.Load("xsl\puhasTekst.xslt")
        XSLTTekst = New XslCompiledTransform
        XSLTTekst.Load("xsl\anaTekst.xslt")

        XSLTQueryDom = New XmlDocument
        ' Loaded as a DOM and not compiled, because btnSearch_Click rewrites its select attribute
        ' before each compile.
        XSLTQueryDom.Load("xsl\query.xslt")

        lblAnaVariants.Text = String.Empty

        Dim variantide_parent_list As ArrayList = New ArrayList
        ' Each entry pairs display text (Desc) with the XPath path of an output unit (Value),
        ' built from the schema prefix.
        variantide_parent_list.Add(New listControlData.list_Control_Data("Väljundisse:                              Lõik", _
                                                                      xmlSchemaFuncs.schemaPr & ":dok/" & xmlSchemaFuncs.schemaPr & ":P"))
        variantide_parent_list.Add(New listControlData.list_Control_Data("Väljundisse:                              Lause", _
                                                                        xmlSchemaFuncs.schemaPr & ":dok/" & _
                                                                        xmlSchemaFuncs.schemaPr & ":P/" & _
                                                                      xmlSchemaFuncs.schemaPr & ":L"))
        cbOutElement.DataSource = variantide_parent_list
        cbOutElement.DisplayMember = "Desc"
        cbOutElement.ValueMember = "Value"
        ' Index 1 selects the sentence unit at startup.
        cbOutElement.SelectedIndex = 1
    End Sub

    ' Legend
    Private Sub tsBtnTextLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnTextLegend.Click
        Dim legend As New frmDlgTextLegend
        legend.ShowDialog()
    End Sub

    ' Analüüsitud tekst
    Private Sub tsBtnText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnText.Click
        showAnaTekst()
    End Sub

    ' Puhasta nimekiri - tkst otsingusse
    Private Sub btnPuhasta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPuhasta.Click
        tbXPath.Text = String.Empty
        slTingimused = New SortedList
    End Sub

    ' Lisa päringu tingimus
    Private Sub btnLisaTingimus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLisaTingimus.Click
        ' Only shows an equality predicate and clears the input; slTingimused and the query are
        ' left unchanged.
        Dim slTingimuse_str As String = xmlSchemaFuncs.seldElemId & "[. = '" & tbValue.Text & "']"
        tbXPath.Text = slTingimuse_str
        tbValue.Text = String.Empty
    End Sub

    ' Puhasta ja näita analüüsimata teksti
    Private Sub tsBtnPuhasTekst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPuhasTekst.Click
        showPuhasTekst()
    End Sub

    ' Tekstilehe avamine
    Private Sub wb_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles wb.DocumentCompleted
        ' Closes the memory stream handed over by showAnaTekst or showPuhasTekst once the page is
        ' loaded.
        wb.DocumentStream.Close()
        ' Each loaded page has its own Document, so the mouse-over handler is attached again every
        ' time.
        AddHandler wb.Document.MouseOver, AddressOf wbMouseOver
    End Sub

    ' Sõnade mouse-over valikud
    Private Sub wbMouseOver(ByVal sender As Object, ByVal e As HtmlElementEventArgs)
        Dim doc As HtmlDocument = CType(sender, HtmlDocument)
        ' The element under the pointer is found from the event's mouse position.
        Dim elem As HtmlElement = doc.GetElementFromPoint(New Point(e.MousePosition.X, e.MousePosition.Y))

        If elem.TagName = "SPAN" Then ' Kui on <SPAN> element, siis kontrolli, kas see on pruuni värviga
            If elem.Style IsNot Nothing Then
                ' Spaces are removed and the text is lower-cased, so "COLOR: Brown" also matches.
                ' Other elements leave lblAnaVariants showing its last text.
                If elem.Style.Replace(" ", String.Empty).ToLower.IndexOf("color:brown") > -1 Then
                    lblAnaVariants.Text = elem.InnerText & ": " & elem.GetAttribute("anaVariandid")
                End If
            End If
        End If
    End Sub
End Class
