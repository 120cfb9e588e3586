' Tags the m and ml entries of one or more dictionary XML volumes with word-class letters and
' writes each volume to a new file. The menu handler checks the first chosen file's name against a
' code taken from its root namespace, loads a key-to-tags index from a text file, then processes
' each volume in turn. For each volume it strips empty elements, converts existing sl values to
' one-letter codes with spSlToMorfoSl, and derives tags for each entry from the index, a
' capitalisation test or the morphology lookup. Derived letters go into new sl elements when the
' group has none; otherwise they are compared with the existing ones, and a mismatch marks the old
' ones and adds sl2 elements. getEXSSl maps one-letter codes to short labels.
Imports System.Text
Imports System.Xml
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a one-letter word-class code to a short label, e.g. "A" to "adj". "N" and "O" both give
    ''' "num", and any other input, including an empty string, is returned unchanged.
    ''' </summary>
    Private Function getEXSSl(ByVal mSl As String) As String
        Dim exSl As String = String.Empty
        If mSl = "S" Then
            exSl = "s"
        ElseIf mSl = "A" Then
            exSl = "adj"
        ElseIf mSl = "N" Then
            exSl = "num"
        ElseIf mSl = "O" Then
            exSl = "num"
        ElseIf mSl = "P" Then
            exSl = "pron"
        ElseIf mSl = "H" Then
            exSl = "pn"
        ElseIf mSl = "V" Then
            exSl = "v"
        ElseIf mSl = "D" Then
            exSl = "adv"
        ElseIf mSl = "K" Then
            exSl = "ks"
        ElseIf mSl = "G" Then
            exSl = "ag"
        ElseIf mSl = "J" Then
            exSl = "konj"
        ElseIf mSl = "I" Then
            exSl = "interj"
        ElseIf mSl = "X" Then
            exSl = "prt"
        Else
            exSl = mSl
        End If
        Return exSl
    End Function

    ''' <summary>
    ''' Maps a dictionary word-class label to the one-letter code used in sl elements. "adj" and
    ''' "partits" both give "A", and "postp" and "prep" both give "K". A label not listed, such as
    ''' "#", is returned as it is.
    ''' </summary>
    Private Function spSlToMorfoSl(ByVal spSl As String) As String
        Dim exSl As String = String.Empty
        If spSl = "subst" Then
            exSl = "S"
        ElseIf spSl = "adj" Then
            exSl = "A"
        ElseIf spSl = "partits" Then
            exSl = "A"
        ElseIf spSl = "num" Then
            exSl = "N"
        ElseIf spSl = "pron" Then
            exSl = "P"
        ElseIf spSl = "pn" Then
            exSl = "H"
        ElseIf spSl = "lv" Then
            exSl = "V"
        ElseIf spSl = "adv" Then
            exSl = "D"
        ElseIf spSl = "postp" Then
            exSl = "K"
        ElseIf spSl = "prep" Then
            exSl = "K"
        ElseIf spSl = "konj" Then
            exSl = "J"
        ElseIf spSl = "interj" Then
            exSl = "I"
        Else
            exSl = spSl
        End If
        Return exSl
    End Function

    ''' <summary>
    ''' Only the first chosen volume's name and namespace are checked. Nodes added to every later
    ''' volume use that first volume's prefix and namespace.
    ''' </summary>
    Private Sub SõnaliigidSPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SõnaliigidSPToolStripMenuItem.Click
        OpenDialog.FilterIndex = 3
        OpenDialog.Multiselect = True
        OpenDialog.Title = "Sisend: SP köited"
        OpenDialog.FileName = String.Empty

        Dim drt As DialogResult = OpenDialog.ShowDialog()
        If drt <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim mvFile As String = OpenDialog.FileNames(0)
        ' Directory, file name and base name (the name up to its last dot) of the first chosen
        ' file.
        Dim xmlDir As String = mvFile.Substring(0, mvFile.LastIndexOf(IO.Path.DirectorySeparatorChar))
        Dim xmlFile As String = mvFile.Substring(mvFile.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
        Dim baName As String = xmlFile.Substring(0, xmlFile.LastIndexOf("."))

        Dim dictCode As String = String.Empty
        Dim defPrefix As String = String.Empty
        Dim defNSUrl As String = String.Empty
        Dim defXmlDoc As New XmlDocument
        defXmlDoc.XmlResolver = Nothing
        defXmlDoc.Load(mvFile)
        defPrefix = defXmlDoc.DocumentElement.Prefix
        defNSUrl = defXmlDoc.DocumentElement.NamespaceURI

        ' The code is the last segment of the root namespace URI, padded to three characters with
        ' underscores, so a URI ending in "/sp" gives "sp_".
        dictCode = defNSUrl.Substring(defNSUrl.LastIndexOf("/") + 1).PadRight(3, "_"c)

        ' The base name must be the code followed by a volume digit. "sp_1_org" passes, while
        ' "sp1" is rejected as too short.
        If baName.Length < 4 Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk peab olema köite number!"), MsgBoxStyle.Critical, baName)
            Exit Sub
        Else
            Dim fileDicCode As String = baName.Substring(0, 3)
            If fileDicCode <> dictCode Then
                MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ('{0}' != '{1}') ning neljas märk peab olema köite number!", fileDicCode, dictCode), MsgBoxStyle.Critical, baName)
                Exit Sub
            End If
            If Not Char.IsDigit(baName(3)) Then
                MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk ('{0}') peab olema köite number!", baName(3)), MsgBoxStyle.Critical, baName)
                Exit Sub
            End If

            ' A bare name such as "sp_1" asks for confirmation with No as the default, and any
            ' answer other than Yes stops the run.
            If baName.Length = 4 And baName.StartsWith(dictCode) Then
                drt = MsgBox("Teisenduse käigus kirjutatakse ka algsed XML failid üle. Algfailid võiksid olla nimetatud nt 'psv1_org.xml', 'ss12_org.xml' jne! Kas jätkata?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Sisendfailide nimed: " & baName)
                If drt <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If
        End If

        ' The name checks above run first, so a file from another dictionary whose name carries
        ' its own code reaches this message instead.
        If dictCode <> "sp_" Then
            MsgBox(String.Format("See siin tahab sõnaperedes lisada sõnaliike ('{0}')!", dictCode), MsgBoxStyle.Critical, dictCode)
            Exit Sub
        End If

        ' The XPath expressions below name the namespace "p", whatever prefix the file uses.
        Dim nmGr As New XmlNamespaceManager(defXmlDoc.NameTable)
        nmGr.AddNamespace("p", defNSUrl)

        ' Start time for the elapsed-time report at the end.
        Dim stdt As DateTime = Now

        Me.Enabled = False
        ' The form is enabled again even when the run fails.
        Try

            ' These form options are set to fixed values for the run, replacing whatever the user
            ' had chosen.
            Me.radVorminimi.Checked = True
            Me.chkTuletusega.Checked = False
            Me.chkLiitsqnaga.Checked = False
            Me.chkSqnastikuga.Checked = True
            Me.chkVäljundiMärgid.Checked = False
            Me.chkMarkSqna.Checked = True

            ' The same variable is passed to the morphology type lookup for every entry of every
            ' volume and is not reset here.
            Dim märgitud As Short = 0

            Dim indeks As String
            Dim varRida() As String

            ' Folded key to tag string; this index is consulted before any other way of finding an
            ' entry's tags.
            Dim reeglid As New SortedList
            ' The index file is read from the working directory in the ANSI code page. Each
            ' non-comment line needs a key and its tags separated by one space, and a line with only
            ' one field throws; the file is closed all the same. Keys are compared after diacritic
            ' folding, and for duplicate keys the first line wins.
            Using msStrm As New StreamReader("indekl.ls", Encoding.Default)
                Do While Not msStrm.EndOfStream
                    Dim mskIndRida As String = msStrm.ReadLine.Trim
                    If mskIndRida.StartsWith(";") Or mskIndRida.Length = 0 Then Continue Do
                    varRida = mskIndRida.Split(" "c)
                    indeks = EstonianMorphology.StripAndFoldDiacritics(varRida(0))
                    If Not reeglid.Contains(indeks) Then
                        reeglid.Add(indeks, varRida(1))
                    End If
                Loop
            End Using

            Dim jooksevXML As String
            Dim xmlDoc As XmlDocument
            Dim baseName As String
            Dim xmlDir2 As String

            Dim everyAttrV As XmlAttribute
            Dim startAttrV As XmlAttribute

            Dim SLs As XmlNodeList
            Dim sl As String

            Dim emptyEl As XmlElement
            Dim mElem As XmlElement

            ' Compound-part separators. When the index has no match, only the text after the last
            ' of these is looked up.
            Dim liitEraldajad() As Char = {"+"c, "-"c, "¤"c, " "c}

            For Each jooksevXML In OpenDialog.FileNames
                xmlDoc = New XmlDocument
                ' With no resolver, external DTDs and entities are not fetched while loading.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(jooksevXML)

                xmlDir2 = jooksevXML.Substring(0, jooksevXML.LastIndexOf(IO.Path.DirectorySeparatorChar))

                xmlFile = jooksevXML.Substring(jooksevXML.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                baseName = xmlFile.Substring(0, xmlFile.LastIndexOf("."))
                ' Template attributes are created per document, because nodes made by one
                ' XmlDocument cannot be attached to another. ge is set to "g" on sl elements that
                ' are added or changed and to "e" on existing ones when a conflict is found; h
                ' with "|" marks sl2 elements of an entry with several alternatives.
                everyAttrV = DirectCast(xmlDoc.CreateNode(XmlNodeType.Attribute, defPrefix, "ge", defNSUrl), XmlAttribute)
                startAttrV = DirectCast(xmlDoc.CreateNode(XmlNodeType.Attribute, defPrefix, "h", defNSUrl), XmlAttribute)
                startAttrV.Value = "|"

                ' The three passes remove elements with no content, elements with only whitespace, and
                ' elements with no descendant text. Each pass reads its whole list before removing, so
                ' a removal does not end the list early. The same cleanup is repeated before saving.
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[not(text() or *)]", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[normalize-space(.) = '']", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[not(.//text())]", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next

                Dim slEl As XmlElement
                ' First pass over existing sl values. "pref" is removed, a "#" in a matching mg or
                ' t group becomes "S", and anything else goes through spSlToMorfoSl.
                For Each slEl In xmlDoc.DocumentElement.SelectNodes(".//p:sl", nmGr)
                    sl = slEl.InnerText.Trim
                    If sl = "pref" Then
                        slEl.ParentNode.RemoveChild(slEl)
                    ElseIf sl = "#" And slEl.ParentNode.LocalName = "mg" AndAlso slEl.ParentNode.SelectSingleNode("p:mag/p:m", nmGr).InnerText.EndsWith("d") Then
                        slEl.InnerText = "S"
                    ElseIf sl = "#" And slEl.ParentNode.LocalName = "t" AndAlso slEl.ParentNode.SelectSingleNode("p:lag/p:ml", nmGr).InnerText.EndsWith("#d") Then
                        slEl.InnerText = "S"
                    Else
                        slEl.InnerText = spSlToMorfoSl(sl)
                    End If
                Next
                Dim msEl As XmlElement
                ' The mm attribute is removed from every m element before tagging.
                For Each msEl In xmlDoc.DocumentElement.SelectNodes(".//p:m[@p:mm]", nmGr)
                    msEl.RemoveAttribute("mm", defNSUrl)
                Next

                ' Every m and ml element is tagged, and the grandparent of each is the group that
                ' receives its sl elements.
                SLs = xmlDoc.DocumentElement.SelectNodes(".//p:m | .//p:ml", nmGr)
                For Each mElem In SLs
                    Dim mStr As String = String.Empty
                    Dim mNode As XmlNode
                    ' Only the element's own text nodes are joined, so text inside its child
                    ' elements is left out of the lookup.
                    For Each mNode In mElem.SelectNodes("text()", nmGr)
                        mStr &= mNode.InnerText
                    Next
                    mStr = mStr.Trim
                    ' Entries ending in ":" or "~" get no tags.
                    If mStr.EndsWith(":") Or mStr.EndsWith("~") Then Continue For

                    Dim msksr As String = EstonianMorphology.StripAndFoldDiacritics(mStr)
                    Dim veel As String = String.Empty
                    ' Lookup order: the whole folded text in the index, then an
                    ' upper-then-lower-case last word, then the morphology lookup on the last
                    ' compound part.
                    If reeglid.Contains(msksr) Then
                        veel = CStr(reeglid(msksr))
                    Else
                        ' LastIndexOfAny gives -1 when there is no space or hyphen, so the whole
                        ' text is used; otherwise "Uus-Meremaa" gives "Meremaa".
                        msksr = mStr.Substring(mStr.LastIndexOfAny(" -".ToCharArray) + 1)
                        msksr = EstonianMorphology.StripAndFoldDiacritics(msksr)
                        ' A word whose folded form starts with an upper-case letter followed by a
                        ' lower-case one gets the tag "##_H". A one-character word goes on to the
                        ' morphology lookup.
                        If msksr.Length > 1 AndAlso (Char.IsUpper(msksr.Chars(0)) And Char.IsLower(msksr.Chars(1))) Then
                            veel = "##_H"
                        Else
                            ' mStr and msksr are overwritten with the last compound part, so the
                            ' "d" and "#d" tests further down look at that part and not at the
                            ' whole entry.
                            mStr = mStr.Substring(mStr.LastIndexOfAny(liitEraldajad) + 1)
                            msksr = EstonianMorphology.StripAndFoldDiacritics(mStr)
                            Dim tüübiPuhver As String = String.Empty
                            EstonianMorphology.leiaTyybid(msksr, tüübiPuhver, märgitud)
                            veel = EstonianMorphology.Trim0(tüübiPuhver).Trim
                            ' A bare "#" result is widened to "##_#", so the pair split below
                            ' yields the letter "#".
                            If veel = "#" Then veel = "##_#"
                        End If
                    End If

                    ' Each "|" alternative is handled separately and may add its own tags to the
                    ' same group.
                    Dim jquTüübid() As String = veel.Split("|"c)
                    Dim jquIndx As Integer
                    For jquIndx = 0 To jquTüübid.GetUpperBound(0)
                        Dim parTüübid As String() = jquTüübid(jquIndx).Trim.Split(parTüübiEraldajad)
                        Dim tekst As String = String.Empty
                        Dim märk As String = String.Empty

                        ' märk collects the distinct letters after the first "_" of each pair, in
                        ' order of first appearance. Pairs "a_SA" and "b_AV" give "SAV", and any
                        ' text after a second "_" is ignored.
                        For Each paar As String In parTüübid
                            Dim sonad As String() = paar.Split("_"c)
                            If tekst.Length > 0 Then
                                If jquTüübid(jquIndx).IndexOf("~") > -1 Then
                                    tekst &= "~"
                                ElseIf jquTüübid(jquIndx).IndexOf("?") > -1 Then
                                    tekst &= "?"
                                End If
                            End If
                            tekst &= sonad(0)
                            If sonad.GetUpperBound(0) > 0 Then
                                For parIndx As Integer = 0 To sonad(1).Length - 1
                                    If Not märk.Contains(sonad(1)(parIndx)) Then märk &= sonad(1)(parIndx)
                                Next
                            End If
                        Next

                        ' The insertion point is the first matching child in document order, not
                        ' in the listed order. When there is none, or the group is neither mg nor
                        ' t, gLokElem is Nothing and InsertBefore appends at the end.
                        Dim gElem As XmlElement = DirectCast(mElem.ParentNode.ParentNode, XmlElement)
                        Dim gLokElem As XmlElement = Nothing
                        If gElem.LocalName = "mg" Then
                            gLokElem = DirectCast(gElem.SelectSingleNode("p:mtg | p:cn2 | p:dg | p:qsg | p:kom_k | p:mvt | p:lvt", nmGr), XmlElement)
                        ElseIf gElem.LocalName = "t" Then
                            gLokElem = DirectCast(gElem.SelectSingleNode("p:cn2 | p:mgr | p:dg | p:mvt | p:lvt | p:qsg | p:kom_k | p:kom_e | p:t", nmGr), XmlElement)
                        End If

                        Dim slNode As XmlElement
                        ' The list is re-read for each alternative, so sl elements added for an
                        ' earlier alternative count as existing ones; sl2 elements never do.
                        Dim slNodes As XmlNodeList = gElem.SelectNodes("p:sl", nmGr)

                        ' Reset to "g" for each alternative because a conflict leaves it at "e".
                        ' Each Clone copies the value current at that moment.
                        everyAttrV.Value = "g"
                        ' With no sl yet, one sl is added per letter, using the same "#"-to-"S"
                        ' rule as the first pass, except that the mg case tests the folded msksr.
                        If slNodes.Count = 0 Then
                            For sl_idx As Integer = 0 To märk.Length - 1
                                slNode = DirectCast(gElem.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, defPrefix, "sl", defNSUrl), gLokElem), XmlElement)
                                Dim täht As String = märk(sl_idx)
                                If täht = "#" And (gElem.LocalName = "mg" And msksr.EndsWith("d")) Then
                                    täht = "S"
                                ElseIf täht = "#" And (gElem.LocalName = "t" And mStr.EndsWith("#d")) Then
                                    täht = "S"
                                End If
                                slNode.InnerText = täht

                                slNode.SetAttributeNode(DirectCast(everyAttrV.Clone, XmlAttribute))
                            Next
                        Else
                            ' Each derived letter not already present is checked against the
                            ' exceptions for a single existing sl. These compare the whole märk,
                            ' so an existing "S" with derived "G" is accepted, while with derived
                            ' "GA" it is a conflict.
                            Dim sllName As String = "sl2"
                            Dim vastuolu As Boolean = False
                            For sl_idx As Integer = 0 To märk.Length - 1
                                If gElem.SelectSingleNode("p:sl[. = '" & märk(sl_idx) & "']", nmGr) Is Nothing Then
                                    If slNodes.Count = 1 And slNodes(0).InnerText = "S" And märk = "G" Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "S" And märk = "X" And gElem.LocalName = "t" And msksr.EndsWith("seep") Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "S" And märk = "#" And gElem.LocalName = "mg" And msksr.EndsWith("d") Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "S" And märk = "#" And gElem.LocalName = "t" And mStr.EndsWith("#d") Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "H" And märk = "#" And gElem.LocalName = "mg" Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "H" And märk = "S" And gElem.LocalName = "mg" Then
                                        Continue For
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "N" And märk = "O" Then
                                        Dim nElem As XmlElement = DirectCast(slNodes(0), XmlElement)
                                        nElem.InnerText = "O"
                                        nElem.SetAttributeNode(DirectCast(everyAttrV.Clone, XmlAttribute))
                                    ElseIf slNodes.Count = 1 And slNodes(0).InnerText = "A" And märk = "G" Then
                                        If jquIndx = 0 Then
                                            Dim aElem As XmlElement = DirectCast(slNodes(0), XmlElement)
                                            aElem.InnerText = "G"
                                            aElem.SetAttributeNode(DirectCast(everyAttrV.Clone, XmlAttribute))
                                        Else
                                            vastuolu = True
                                        End If
                                    Else
                                        ' Any other missing letter is a conflict and ends the
                                        ' check.
                                        vastuolu = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' On conflict, every existing sl gets ge="e" and the derived letters
                            ' are added as sl2 elements. Each sl2 carries h="|" only when the
                            ' entry has more than one alternative.
                            If vastuolu Then
                                everyAttrV.Value = "e"
                                For Each slNode In gElem.SelectNodes("p:sl", nmGr)
                                    slNode.SetAttributeNode(DirectCast(everyAttrV.Clone, XmlAttribute))
                                Next

                                For sl_idx As Integer = 0 To märk.Length - 1
                                    slNode = DirectCast(gElem.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, defPrefix, sllName, defNSUrl), gLokElem), XmlElement)
                                    slNode.InnerText = märk(sl_idx)
                                    If jquTüübid.GetUpperBound(0) > 0 Then slNode.SetAttributeNode(DirectCast(startAttrV.Clone, XmlAttribute))
                                Next
                            End If
                        End If
                    Next
                Next

                ' This second cleanup also removes parents left empty when "pref" sl elements were
                ' removed after the first cleanup ran.
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[not(text() or *)]", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[normalize-space(.) = '']", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next
                For Each emptyEl In xmlDoc.DocumentElement.SelectNodes(".//*[not(.//text())]", nmGr).Cast(Of XmlElement).ToArray
                    emptyEl.ParentNode.RemoveChild(emptyEl)
                Next

                ' Output is named from the code and the whole volume number, so "sp_1_org.xml" becomes
                ' "sp_1_uus.xml" and "sp_10_org.xml" "sp_10_uus.xml". Two inputs from the same volume
                ' write to the same output file.
                xmlDoc.Save(xmlDir2 & "/" & System.Text.RegularExpressions.Regex.Match(baseName, "^.{0,4}\d*").Value & "_uus.xml")
            Next

        Finally
            Me.Enabled = True
        End Try
        ' The report appears only when every volume was saved, because an exception passes through
        ' the Finally block and skips it. Hours, Minutes and Seconds are components of the
        ' TimeSpan, so whole days are not shown.
        Dim ennt As DateTime = Now
        Dim tspn As TimeSpan = ennt.Subtract(stdt)

        Console.WriteLine()
        Console.WriteLine("OK ... " & String.Format("{0}h, {1}m, {2}s", tspn.Hours, tspn.Minutes, tspn.Seconds))
        Console.WriteLine()
        MsgBox("OK..." & ControlChars.NewLine & String.Format("{0}h, {1}m, {2}s", tspn.Hours, tspn.Minutes, tspn.Seconds))
    End Sub

    Private Sub SõnaliigidToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SõnaliigidToolStripMenuItem.Click
        ' Shows the word-class dialog without blocking, with this form as its owner.
        frmDlgSõnaliigid.Show(Me)
    End Sub
End Class
