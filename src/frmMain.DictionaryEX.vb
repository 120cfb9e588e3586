' Fills morphology entries in dictionary volume XML files, one selected volume after another, and
' saves each result as a new "_uus.xml" file beside its input. One click handler runs the whole
' pipeline. It checks the first chosen file's name against a code taken from the root namespace
' and fixes the form's option controls. Then, for each mg element that has an mt of 19 or 25, it
' sends the text of the m element through getLemmasForSyn, getValtegaSqna,
' EstonianMorphology.leiaTyybid and paradigmaString. The resulting forms are gathered in a
' SortedList keyed by form tag and written in the tag order of clspath or satpath. Entries that
' cannot be resolved get a marker mk ("###", "111" or "000"), and a count of written entries and
' the elapsed time are reported at the end.
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first selected file is validated. Its namespace, prefix and code are reused for
    ''' every other selected file without checking them again.
    ''' </summary>
    Private Sub MorfKirjeteLisamineEXToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MorfKirjeteLisamineEXToolStripMenuItem.Click
        Dim dlgResult As Windows.Forms.DialogResult

        ' FilterIndex 3 picks the third entry of the dialog's filter list. Multiselect lets
        ' several volumes be processed in one run.
        OpenDialog.FilterIndex = 3
        OpenDialog.Multiselect = True
        OpenDialog.Title = "Sisend: köited"
        OpenDialog.FileName = String.Empty

        dlgResult = OpenDialog.ShowDialog()
        ' Cancelling the dialog leaves before any file is read.
        If Not dlgResult = DialogResult.OK Then Exit Sub

        Dim fileName As String
        ' The name checks below look only at this first path. FileNames holds full paths, so
        ' splitting on the last directory separator finds the folder.
        fileName = OpenDialog.FileNames(0)

        Dim strPath As String

        strPath = String.Empty

        Dim docFileName As String
        docFileName = String.Empty

        Dim strDir As String
        strDir = String.Empty

        Dim xNamespace As String
        xNamespace = String.Empty
        Dim xPrefix As String
        xPrefix = String.Empty

        ' Sõnastiku (lühi)kood
        Dim vocCode As String
        vocCode = String.Empty

        ' Splitting at the last separator turns "C:\d\ex_1.xml" into strDir "C:\d" and docFileName
        ' "ex_1.xml". strPath then drops the extension, giving "ex_1".
        strDir = fileName.Substring(0, fileName.LastIndexOf(IO.Path.DirectorySeparatorChar))
        docFileName = fileName.Substring(fileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

        strPath = docFileName.Substring(0, docFileName.LastIndexOf("."))

        Dim xmlDoc As XmlDocument
        xmlDoc = New XmlDocument
        ' The first file is loaded here only to read the root element's prefix and namespace URI.
        ' Every file, this one included, is loaded again inside the loop.
        xmlDoc.Load(fileName)

        xPrefix = xmlDoc.DocumentElement.Prefix
        xNamespace = xmlDoc.DocumentElement.NamespaceURI

        ' The code is the last segment of the root namespace URI, padded with underscores to three
        ' characters. A URI ending in "/ex" gives "ex_" and one ending in "/epf" gives "epf". A
        ' longer segment is kept whole and can never equal the three-character file prefix.
        vocCode = xNamespace.Substring(xNamespace.LastIndexOf("/") + 1).PadRight(3, "_"c)

        ' Names shorter than four characters are rejected first, because the next checks read the
        ' first three characters and the fourth.
        If strPath.Length < 4 Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk peab olema köite number!"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, strPath)
            Exit Sub
        End If

        Dim strKood As String
        strKood = strPath.Substring(0, 3)

        ' For "ex_1", strKood is "ex_", which must equal vocCode exactly, including case.
        If Not strKood = vocCode Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ('{0}' != '{1}') ning neljas märk peab olema köite number!", strKood, vocCode), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, strPath)
            Exit Sub
        End If

        ' Only the fourth character must be a digit, so "ex_12_org" passes while "ex_a1" is
        ' rejected.
        If Not Char.IsDigit(strPath.Chars(3)) Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk ('{0}') peab olema köite number!", strPath.Chars(3)), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, strPath)
            Exit Sub
        End If

        ' A base name of exactly four characters, such as "ex_1", asks for confirmation with No as
        ' the default button. The StartsWith part is already satisfied by the prefix check above.
        If strPath.Length = 4 And strPath.StartsWith(vocCode) Then
            dlgResult = MsgBox("Teisenduse käigus kirjutatakse ka algsed XML failid üle. Algfailid võiksid olla nimetatud nt 'psv1_org.xml', 'ss12_org.xml' jne! Kas jätkata?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Sisendfailide nimed: " & strPath)
            If Not dlgResult = DialogResult.Yes Then Exit Sub
        End If

        ' Only the codes "ex_" and "epf" go on. A wrong file name is reported before a wrong
        ' dictionary code.
        If Not (vocCode = "ex_" Or vocCode = "epf") Then
            MsgBox("Morf. kirjeid saab tekitada siin vaid Eesti-X, EPF baasis (ex_, epf)!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, vocCode)
            Exit Sub
        End If

        Dim nsMgr As XmlNamespaceManager
        ' The manager uses the first document's name table and namespace for all files. Every
        ' selected volume must therefore use the same namespace URI for the XPath queries to
        ' match.
        nsMgr = New XmlNamespaceManager(xmlDoc.NameTable)
        ' Every XPath below names the namespace "x", whatever prefix the document itself uses.
        nsMgr.AddNamespace("x", xNamespace)

        Dim srtDate As DateTime
        ' The start time is taken here and compared with Now after the run, for the console and
        ' message-box report.
        srtDate = Now()
        ' The form is enabled again even when the run fails.
        Me.Enabled = False
        Try

            ' The option controls are forced to one fixed combination for the whole run,
            ' overriding whatever the user had selected.
            radVorminimi.Checked = True
            chkTuletusega.Checked = False
            chkLiitsqnaga.Checked = True
            chkSqnastikuga.Checked = True
            chkVäljundiMärgid.Checked = True
            chkMarkSqna.Checked = True

            ' viis is passed to paradigmaString, and results are written only when viis is 0.
            Dim viis As Short
            viis = 0

            Dim koodiKuju As Short
            ' koodiKuju and märgitud are passed unchanged to the EstonianMorphology calls.
            ' märgitud = 1 also routes every lemma through getValtegaSqna below.
            koodiKuju = 0

            Dim märgitud As Short
            märgitud = 1

            Dim clspath As String
            ' clspath and satpath serve two roles. Contains(";" & tag & ";") decides which tags
            ' are kept, and the list between the outer semicolons, split on ";", fixes the order
            ' in which kept forms are written. satpath is used for class "V" and clspath for every
            ' other class.
            clspath = ";ID;SgN;SgG;SgP;SgAdt;PlG;PlP;"

            Dim satpath As String
            satpath = ";Sup;Inf;IndPrSg3;PtsPtIps;IndIpfSg3;ImpPrPl2;IndPrIps;"

            Dim kymbesulu As String
            ' kymbesulu is the marker inserted into a form at the offset reported in the paradigm
            ' output.
            kymbesulu = "["

            Dim splitter As String
            ' splitter joins alternative forms of one tag inside a single pairlist value. It is
            ' split again with Regex.Split, and since "_&_" holds no regex metacharacters it
            ' matches literally.
            splitter = "_&_"

            Dim shortGramCode As String
            ' shortGramCode selects the write mode. "2" fills the existing grp whose mfp/mt is 19
            ' or 25 and removes mkl elements before saving. "1" inserts new grp elements before
            ' the first v or s child. Its value is also stored in every written grp's g attribute.
            shortGramCode = "2"

            Dim cnt As Integer
            ' cnt counts grp elements filled or created with forms across all volumes; marker
            ' groups are not counted.
            cnt = 0

            For Each volumeFile As String In OpenDialog.FileNames

                ' Each volume is loaded afresh, so changes never carry over from one file to the
                ' next.
                xmlDoc = New XmlDocument
                xmlDoc.Load(volumeFile)

                ' strDir and strPath are recomputed per file, so each output goes beside its own
                ' input and is named after it.
                strDir = volumeFile.Substring(0, volumeFile.LastIndexOf(IO.Path.DirectorySeparatorChar))
                docFileName = volumeFile.Substring(volumeFile.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

                strPath = docFileName.Substring(0, docFileName.LastIndexOf("."))

                Dim nodeListMG As XmlNodeList
                ' Only mg elements directly under A/P are taken, and only those containing, at any
                ' depth, an mt whose whole text is "19" or "25".
                nodeListMG = xmlDoc.DocumentElement.SelectNodes("x:A/x:P/x:mg[.//x:mt[. = '19' or . = '25']]", nsMgr)

                For Each nodeMg As XmlElement In nodeListMG
                    Dim node As XmlNode
                    Dim nodeMGm As XmlElement = nodeMg.SelectSingleNode("x:m", nsMgr)
                    Dim strMsyn As String
                    strMsyn = String.Empty
                    ' Only text nodes directly under m are joined, so text inside child elements
                    ' of m is left out before trimming.
                    For Each node In nodeMGm.SelectNodes("text()")
                        strMsyn &= node.InnerText
                    Next
                    strMsyn = strMsyn.Trim

                    ' Multi-word texts and texts ending in "-" or "+" get no grp at all, not even
                    ' a marker.
                    If strMsyn.IndexOf(" ") > -1 Then GoTo skip

                    If strMsyn.EndsWith("-") Or strMsyn.EndsWith("+") Then GoTo skip

                    Dim strMorfs As String
                    ' The result holds zero or more lemmas, each introduced by
                    ' EstonianMorphology.MarkerStart. An empty string means nothing was found.
                    strMorfs = getLemmasForSyn(strMsyn)

                    Dim strLemmaV As String
                    Dim strLemmaVtuletuseta As String
                    Dim strVorm As String

                    ' With no lemma, a "###" marker grp is written and the whole entry is left.
                    ' The "111" and "000" markers use the same grp/g/mfp/mkg/mk shape.
                    If strMorfs.Length = 0 Then
                        Console.WriteLine("{0}: ###", strMsyn)

                        Dim node0st As XmlElement = nodeMg.SelectSingleNode("x:v | x:s", nsMgr)
                        ' InsertBefore with a Nothing reference node appends at the end, so the
                        ' grp goes last when mg has neither v nor s.
                        Dim nodeGRP As XmlElement = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "grp", xNamespace), node0st)
                        Dim newGRP_att_g As XmlAttribute = nodeGRP.SetAttributeNode(xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace))
                        newGRP_att_g.Value = shortGramCode

                        Dim nodeMFP As XmlElement = nodeGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mfp", xNamespace))
                        Dim nodeMKG As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mkg", xNamespace))
                        Dim nodeMK As XmlElement = nodeMKG.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mk", xNamespace))
                        nodeMK.InnerText = "###"
                        GoTo skip

                    End If

                    Dim tuleneLemma As String
                    tuleneLemma = String.Empty
                    Dim mitmus As String
                    mitmus = String.Empty
                    Dim suhe As String
                    suhe = String.Empty
                    strLemmaV = String.Empty

                    Dim totlen As Integer
                    totlen = 0
                    Dim totvlen As Integer
                    totvlen = 0

                    Dim prevLemmas As String
                    ' prevLemmas, prevVorms and labeledVorms are ";"-delimited seen-sets: an item
                    ' is skipped once ";item;" occurs in them. This way each distinct lemma and
                    ' form is handled only once per entry.
                    prevLemmas = ";"
                    ' A string that begins with the marker yields an empty first piece, which is
                    ' skipped.
                    For Each strLemmaTmp As String In strMorfs.Split(CChar(EstonianMorphology.MarkerStart))

                        If strLemmaTmp = String.Empty Then Continue For
                        If prevLemmas.Contains(";" & strLemmaTmp & ";") Then Continue For
                        prevLemmas &= strLemmaTmp & ";"
                        mitmus = ""
                        suhe = ""
                        strLemmaV = strLemmaTmp
                        ' Prefix flags are stripped in a fixed order, "¡" then "?" then "+". So
                        ' "¡?+abc" becomes "abc" with mitmus "pl" and suhe "+", while "+¡abc"
                        ' becomes "¡abc" with only suhe set. mitmus later adds a vk element, and
                        ' suhe is prepended to the mk text.
                        If strLemmaTmp.StartsWith("¡") Then
                            strLemmaTmp = strLemmaTmp.Substring(1)
                            mitmus = "pl"
                        End If
                        If strLemmaTmp.StartsWith("?") Then
                            strLemmaTmp = strLemmaTmp.Substring(1)
                        End If
                        If strLemmaTmp.StartsWith("+") Then
                            strLemmaTmp = strLemmaTmp.Substring(1)
                            suhe = "+"
                        End If

                        strLemmaVtuletuseta = String.Empty
                        If märgitud = 1 Then
                            ' The returned string may hold several forms joined by "|", each
                            ' optionally followed by a space and a label. All of them are
                            ' processed in turn.
                            strLemmaVtuletuseta = getValtegaSqna(strLemmaTmp)
                        Else
                            strLemmaVtuletuseta = strLemmaTmp
                        End If

                        Dim prevVorms As String
                        prevVorms = ";"
                        Dim labeledVorms As String
                        labeledVorms = ";"
                        For Each strVorm In strLemmaVtuletuseta.Split("|"c)

                            ' prevVorms checks the raw form including its label, while
                            ' labeledVorms checks the bare form. The same form with two different
                            ' labels is therefore processed once, with the first label.
                            If prevVorms.Contains(";" & strVorm & ";") Then Continue For
                            prevVorms &= strVorm & ";"

                            Dim sl As String = String.Empty
                            ' Text after the last space becomes the label sl, so "abc 09~11" gives
                            ' form "abc" and sl "09~11". With no space, sl stays empty and is
                            ' taken from tuleneLemma after leiaTyybid.
                            Dim lyhiosa As Integer = strVorm.LastIndexOf(" ")
                            If lyhiosa > -1 Then
                                sl = strVorm.Substring(lyhiosa + 1).Trim
                                strVorm = strVorm.Substring(0, lyhiosa).Trim
                            End If

                            If labeledVorms.Contains(";" & strVorm & ";") Then Continue For
                            labeledVorms &= strVorm & ";"

                            tuleneLemma = String.Empty
                            Dim vlen As Short
                            ' tuleneLemma is cleared first because it is read back after the call.
                            ' The Short result vlen is added to totvlen and also sizes the
                            ' paradigmaString call below.
                            vlen = EstonianMorphology.leiaTyybid(strVorm, tuleneLemma, märgitud)
                            totvlen += vlen

                            If sl = String.Empty Then
                                sl = EstonianMorphology.Trim0(tuleneLemma).Trim
                            End If

                            Dim slexMult As Boolean = False
                            ' slexMult is set only when sl has "~" or "?" and contains both codes
                            ' of one listed pair, e.g. "11~09" or "05?07". In that case all
                            ' paradigm lines of the form are merged into one pairlist and written
                            ' together after the line loop.
                            If sl.Contains("~") Or sl.Contains("?") Then
                                If sl.Contains("11") And sl.Contains("09") Then
                                    slexMult = True
                                ElseIf sl.Contains("12") And sl.Contains("10") Then
                                    slexMult = True
                                ElseIf sl.Contains("23") And sl.Contains("22") Then
                                    slexMult = True
                                ElseIf sl.Contains("05") And sl.Contains("07") Then
                                    slexMult = True
                                ElseIf sl.Contains("03") And sl.Contains("05") Then
                                    slexMult = True
                                ElseIf sl.Contains("17") And sl.Contains("16") Then
                                    slexMult = True
                                ElseIf sl.Contains("18") And sl.Contains("17") Then
                                    slexMult = True
                                End If
                            End If

                            Dim strMt2 As String
                            strMt2 = String.Empty
                            Dim strMt2b As String
                            strMt2b = String.Empty
                            Dim strMt2alt As String
                            strMt2alt = String.Empty
                            ' For a merged label, strMt2alt keeps the separator and strMt2b
                            ' collects the part after the first "_" of each piece, without
                            ' repeats. "09_S~11_S" gives strMt2b "S", and a piece without "_" is
                            ' taken whole.
                            If slexMult Then
                                If sl.Contains("~") Then
                                    strMt2alt = "~"
                                    Dim sls As String() = sl.Split("~"c)
                                    For Each sd As String In sls
                                        Dim sl2 As String = sd.Substring(sd.IndexOf("_") + 1)
                                        If Not strMt2b.Contains(sl2) Then
                                            strMt2b &= sl2
                                        End If
                                    Next
                                Else
                                    strMt2alt = "?"
                                    Dim sls As String() = sl.Split("?"c)
                                    For Each sd As String In sls
                                        Dim sl2 As String = sd.Substring(sd.IndexOf("_") + 1)
                                        If Not strMt2b.Contains(sl2) Then
                                            strMt2b &= sl2
                                        End If
                                    Next
                                End If
                            End If

                            Dim tüübiSuurus As Short
                            tüübiSuurus = 110
                            ' tuleneLemma becomes a 10000-character buffer of ChrW(0) for
                            ' paradigmaString to fill, and the length passed is vlen * 110. Trim0
                            ' and Trim are applied to the result before parsing.
                            tuleneLemma = New String(ChrW(0), 10000)
                            Dim rodlen As Short
                            Try
                                ' vlen and tüübiSuurus are both Short, so the product is computed as
                                ' Short and overflows once vlen reaches 298 (298 * 110 = 32780 >
                                ' 32767). The resulting OverflowException is raised inside the
                                ' Try, so that form gets a "111" marker instead of a paradigm.
                                rodlen = EstonianMorphology.paradigmaString(strVorm, märgitud, koodiKuju, tuleneLemma, CShort(vlen * tüübiSuurus), viis)
                            Catch exn As Exception
                                ' A failed paradigm call writes a "111" marker grp and moves on to
                                ' the next form. By contrast, "###" and "000" abandon the whole
                                ' entry.
                                Console.WriteLine("{0}: 111", strMsyn)

                                Dim node0st As XmlElement = nodeMg.SelectSingleNode("x:v | x:s", nsMgr)
                                Dim nodeGRP As XmlElement = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "grp", xNamespace), node0st)
                                Dim newGRP_att_g As XmlAttribute = nodeGRP.SetAttributeNode(xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace))
                                newGRP_att_g.Value = shortGramCode

                                Dim nodeMFP As XmlElement = nodeGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mfp", xNamespace))
                                Dim nodeMKG As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mkg", xNamespace))
                                Dim nodeMK As XmlElement = nodeMKG.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mk", xNamespace))
                                nodeMK.InnerText = "111"
                                Continue For
                            End Try

                            tuleneLemma = EstonianMorphology.Trim0(tuleneLemma).Trim
                            ' rodlen is added to totlen. Only a positive rodlen leads to parsing;
                            ' zero or less writes "000".
                            totlen += rodlen

                            If viis = 0 Then
                                Dim ridu As Integer = 0
                                If rodlen > 0 Then
                                    Dim pairlist As SortedList
                                    pairlist = New SortedList

                                    ' Paradigm lines are separated by "|". Each line is
                                    ' ";"-separated, its first field is "type,class,variant" and
                                    ' the rest are "tag=value" pairs, e.g. "27,V,1;Sup=abcde,3".
                                    Dim strSpl() As String = tuleneLemma.Split("|"c)
                                    For Ido As Integer = 0 To strSpl.GetUpperBound(0)
                                        Dim strLine As String = strSpl(Ido)
                                        Dim sortedVorm() As String = strLine.Split(";"c)
                                        Dim strLex() As String = sortedVorm(0).Split(","c)

                                        Dim kandLP As String
                                        kandLP = strLex(0) & "_" & strLex(1) & " var " & strLex(2)

                                        Dim tunnusedV As String()
                                        Dim tunnusedVVart As String
                                        tunnusedVVart = strLex(1)
                                        ' Class "V" selects the verb tag order. Any other class
                                        ' string uses clspath, and each of its characters later
                                        ' becomes one sl element through getEXSSl.
                                        If tunnusedVVart = "V" Then
                                            tunnusedV = satpath.Substring(1, satpath.Length - 2).Split(";"c)
                                        Else
                                            tunnusedV = clspath.Substring(1, clspath.Length - 2).Split(";"c)
                                        End If

                                        Dim kandLEX As String
                                        kandLEX = strLex(0)
                                        Dim shortV As String
                                        ' shortV starts as the unpadded type. It is padded to two
                                        ' digits only after the verb removals below, which compare
                                        ' the unpadded kandLEX, so "9" is written as "09".
                                        shortV = kandLEX

                                        For Idt As Integer = 1 To sortedVorm.GetUpperBound(0)
                                            Dim sortedLine As String = sortedVorm(Idt)
                                            Dim tunnus As String
                                            ' The tag is the text before "=". Tags found in
                                            ' neither list are ignored, and ridu counts the kept
                                            ' ones.
                                            tunnus = sortedLine.Substring(0, sortedLine.IndexOf("=")).Trim
                                            If clspath.Contains(";" & tunnus & ";") Or satpath.Contains(";" & tunnus & ";") Then
                                                ridu += 1
                                                Dim tunnuse As String
                                                tunnuse = sortedLine.Substring(sortedLine.IndexOf("=") + 1).Trim

                                                ' An empty value is treated as "-,-1", which turns
                                                ' into "-" below because its offset is not positive.
                                                If tunnuse.Length = 0 Then tunnuse = "-,-1"

                                                Dim tavad As String()
                                                ' A value may hold several "~"-separated
                                                ' alternatives, each "form,offset". The first is
                                                ' handled here and the rest in the loop further
                                                ' down.
                                                tavad = tunnuse.Split("~"c)
                                                Dim kandMT As String()
                                                kandMT = tavad(0).Split(","c)
                                                Dim strMT As String
                                                Dim offset As String
                                                strMT = kandMT(0)
                                                offset = kandMT(1)
                                                ' offset is a String, so the comparisons with 0 and
                                                ' with Length convert it to a number at run time.
                                                ' "abcdef,3" becomes "abc[def". "abcd,4" becomes
                                                ' "abc/d" for PlP or PlG and stays "abcd" for other
                                                ' tags. A longer offset leaves the form unchanged,
                                                ' and an offset of 0 or less gives "-".
                                                If offset > 0 Then
                                                    If strMT.Length > offset Then
                                                        strMT = strMT.Insert(CInt(offset), kymbesulu)
                                                    ElseIf strMT.Length = offset Then
                                                        If tunnus = "PlP" Or tunnus = "PlG" Then
                                                            strMT = strMT.Insert(strMT.Length - 1, "/")
                                                        End If
                                                    End If
                                                Else
                                                    strMT = "-"
                                                End If

                                                ' With slexMult, a tag already present from an
                                                ' earlier line gets the new form appended after
                                                ' splitter, unless it is "-" or already listed.
                                                ' Otherwise Add is used, and SortedList.Add raises
                                                ' ArgumentException if the key is already present.
                                                If slexMult AndAlso pairlist.ContainsKey(tunnus) Then
                                                    If Not strMT = "-" Then
                                                        Dim ts As String() = Regex.Split(pairlist(tunnus).ToString(), splitter)
                                                        If Array.IndexOf(ts, strMT) < 0 Then
                                                            With pairlist
                                                                .Item(tunnus) &= splitter & strMT
                                                            End With
                                                        End If
                                                    End If
                                                Else
                                                    pairlist.Add(tunnus, strMT)
                                                End If

                                                ' Further alternatives are merged into the tag's
                                                ' entry only when their offset is positive, with the
                                                ' same "[" and "/" insertion and the same duplicate
                                                ' check. The entry always exists here, because the
                                                ' first alternative was added or found above.
                                                If tavad.GetUpperBound(0) > 0 Then
                                                    For I2 As Integer = 1 To tavad.GetUpperBound(0)
                                                        Dim tava As String = tavad(I2)
                                                        kandMT = tava.Split(","c)
                                                        strMT = kandMT(0)
                                                        offset = kandMT(1)
                                                        If offset > 0 Then
                                                            If strMT.Length > offset Then
                                                                strMT = strMT.Insert(CInt(offset), kymbesulu)
                                                            ElseIf strMT.Length = offset Then
                                                                If tunnus = "PlP" Or tunnus = "PlG" Then
                                                                    strMT = strMT.Insert(strMT.Length - 1, "/")
                                                                End If
                                                            End If
                                                            Dim ts As String() = Regex.Split(pairlist(tunnus).ToString(), splitter)
                                                            If Array.IndexOf(ts, strMT) < 0 Then
                                                                With pairlist
                                                                    .Item(tunnus) &= splitter & strMT
                                                                End With
                                                            End If
                                                        End If
                                                    Next
                                                End If

                                            End If
                                        Next

                                        If pairlist.Count > 0 Then
                                            ' For verb types 27 to 31, three tags are dropped
                                            ' before writing, and for 32 to 35 only IndPrIps.
                                            ' Removing a missing key does nothing.
                                            If Not kandLEX = "41" Then
                                                If tunnusedVVart = "V" Then
                                                    If kandLEX = "27" Or kandLEX = "28" Or kandLEX = "29" Or kandLEX = "30" Or kandLEX = "31" Then
                                                        pairlist.Remove("IndIpfSg3")
                                                        pairlist.Remove("ImpPrPl2")
                                                        pairlist.Remove("IndPrIps")
                                                    ElseIf kandLEX = "32" Or kandLEX = "33" Or kandLEX = "34" Or kandLEX = "35" Then
                                                        pairlist.Remove("IndPrIps")
                                                    End If
                                                End If
                                            End If
                                        End If

                                        shortV = shortV.PadLeft(2, "0"c)

                                        ' strMt2 collects every line's padded type, each preceded
                                        ' by strMt2alt. With "~" and types 9 and 11 it becomes
                                        ' "~09~11"; without slexMult it is not used afterwards.
                                        strMt2 &= strMt2alt & shortV
                                        ' Without slexMult, each paradigm line is written as soon
                                        ' as it is parsed. With slexMult, lines accumulate and are
                                        ' written once after the line loop.
                                        If Not slexMult AndAlso pairlist.Count > 0 Then
                                            Dim tuleneLemmaV As String
                                            tuleneLemmaV = String.Empty
                                            For Each pitem As String In tunnusedV
                                                If pairlist.ContainsKey(pitem) Then
                                                    ' A comma goes before PlG and before IndIpfSg3, so
                                                    ' the values " a"," b"," c"," d" with PlG fourth
                                                    ' give "a b c, d" after trimming.
                                                    If pitem = "PlG" Or pitem = "IndIpfSg3" Then
                                                        tuleneLemmaV &= ","
                                                    End If
                                                    ' For type 25, when PlG has at least two
                                                    ' alternatives, the first without "[" ends in
                                                    ' "ikkude" and the second without "/" ends in "ike",
                                                    ' the two are swapped. The value is rebuilt from
                                                    ' those two alone, so a third alternative is
                                                    ' dropped. PlP is treated the same way below with
                                                    ' "ikkusid" and "ikke".
                                                    If shortV = "25" And pitem = "PlG" Then
                                                        Dim psplitter() As String = Regex.Split(pairlist(pitem).ToString(), splitter)
                                                        If psplitter.GetUpperBound(0) > 0 Then
                                                            Dim revSpl As String = String.Empty
                                                            If psplitter(0).Replace(kymbesulu, String.Empty).EndsWith("ikkude") And psplitter(1).Replace("/", String.Empty).EndsWith("ike") Then
                                                                revSpl = psplitter(1) & splitter & psplitter(0)
                                                                pairlist(pitem) = revSpl
                                                            End If
                                                        End If
                                                    End If
                                                    If shortV = "25" And pitem = "PlP" Then
                                                        Dim psplitter() As String = Regex.Split(pairlist(pitem).ToString(), splitter)
                                                        If psplitter.GetUpperBound(0) > 0 Then
                                                            Dim revSpl As String = String.Empty
                                                            If psplitter(0).Replace(kymbesulu, String.Empty).EndsWith("ikkusid") And psplitter(1).Replace("/", String.Empty).EndsWith("ikke") Then
                                                                revSpl = psplitter(1) & splitter & psplitter(0)
                                                                pairlist(pitem) = revSpl
                                                            End If
                                                        End If
                                                    End If
                                                    ' For type 19 with at least two PlP alternatives,
                                                    ' those ending in "sid" are removed. If all of them
                                                    ' end in "sid", the value becomes empty and only a
                                                    ' space is added for it.
                                                    If shortV = "19" And pitem = "PlP" Then
                                                        Dim psplitter() As String = Regex.Split(pairlist(pitem).ToString(), splitter)
                                                        If psplitter.GetUpperBound(0) > 0 Then
                                                            Dim revSpl As String = String.Empty
                                                            For spi As Integer = 0 To psplitter.GetUpperBound(0)
                                                                If Not psplitter(spi).EndsWith("sid") Then
                                                                    If revSpl.Length > 0 Then revSpl &= splitter
                                                                    revSpl &= psplitter(spi)
                                                                End If
                                                            Next
                                                            pairlist(pitem) = revSpl
                                                        End If
                                                    End If
                                                    ' Values are joined with single spaces in tag order.
                                                    ' Alternatives inside one value stay joined by
                                                    ' splitter.
                                                    tuleneLemmaV &= " " & pairlist(pitem)
                                                End If
                                            Next

                                            tuleneLemmaV = tuleneLemmaV.Trim

                                            ' Characters with codes 26, 27, 28 and 29 are removed
                                            ' from the final string before it is stored.
                                            tuleneLemmaV = tuleneLemmaV.Replace(CStr(Chr(26)), String.Empty).Replace(CStr(Chr(27)), String.Empty).Replace(CStr(Chr(29)), String.Empty).Replace(CStr(Chr(28)), String.Empty)

                                            Dim nodeV As XmlElement = nodeMg.SelectSingleNode("x:v | x:s", nsMgr)
                                            Dim newGRP As XmlElement
                                            If shortGramCode = "2" Then

                                                If shortV = "19" Or shortV = "25" Then
                                                    ' In mode "2" only types 19 and 25 are written. They
                                                    ' go into the existing grp whose mfp/mt equals the
                                                    ' padded type, which must already hold an mk under
                                                    ' mfp/mkg.
                                                    newGRP = nodeMg.SelectSingleNode("x:grp[x:mfp/x:mt = '" & shortV & "']", nsMgr)
                                                    ' GetAttribute looks the attribute up by the literal
                                                    ' qualified name "x:g". A grp whose value is "1" is
                                                    ' left unchanged and not counted.
                                                    If Not newGRP.GetAttribute("x:g") = "1" Then
                                                        Dim nodeMK As XmlElement = newGRP.SelectSingleNode("x:mfp/x:mkg/x:mk", nsMgr)
                                                        nodeMK.InnerText = suhe & tuleneLemmaV
                                                        Dim newGRP_att_g As XmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace)
                                                        newGRP_att_g.Value = shortGramCode
                                                        newGRP.SetAttributeNode(newGRP_att_g)

                                                        cnt += 1
                                                    End If
                                                End If

                                            ElseIf shortGramCode = "1" Then
                                                ' In mode "1", a new grp is built before the first v
                                                ' or s child. It holds mk with the forms, mt with
                                                ' the padded type unless it is "41", and a gri with
                                                ' one sl per class character.
                                                newGRP = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "grp", xNamespace), nodeV)
                                                Dim nodeMFP As XmlElement = newGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mfp", xNamespace))
                                                Dim nodeMKG As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mkg", xNamespace))
                                                Dim nodeMK As XmlElement = nodeMKG.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mk", xNamespace))
                                                nodeMK.InnerText = suhe & tuleneLemmaV
                                                If Not shortV = "41" Then
                                                    Dim nodeMT As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mt", xNamespace))
                                                    nodeMT.InnerText = shortV
                                                End If
                                                Dim nodeGRI As XmlElement = newGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "gri", xNamespace))

                                                For Isl As Integer = 0 To tunnusedVVart.Length - 1
                                                    Dim singleChar As Char = tunnusedVVart.Chars(Isl)
                                                    Dim nodeSL As XmlElement = nodeGRI.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "sl", xNamespace))
                                                    nodeSL.InnerText = getEXSSl(singleChar)
                                                Next

                                                ' A plural lemma adds a single vk "pl" before the
                                                ' grp, and only when mg has no vk yet.
                                                If mitmus = "pl" Then
                                                    Dim nodeVK As XmlElement = nodeMg.SelectSingleNode("x:vk", nsMgr)
                                                    If nodeVK Is Nothing Then
                                                        nodeVK = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "vk", xNamespace), newGRP)
                                                        nodeVK.InnerText = mitmus
                                                    End If
                                                End If
                                                Dim newGRP_att_g As XmlAttribute = newGRP.SetAttributeNode(xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace))
                                                newGRP_att_g.Value = shortGramCode
                                                cnt += 1
                                            End If

                                            ' A fresh pairlist after each written line keeps one
                                            ' line's tags from mixing with the next line's.
                                            pairlist = New SortedList
                                        End If
                                    Next

                                    ' The merged write happens only in mode "1", so in mode "2" a
                                    ' merged form writes nothing. Its mt lists all types joined by
                                    ' splitter: "~09~11" becomes "09_&_11", with "?" appended when
                                    ' the label used "?".
                                    If slexMult AndAlso pairlist.Count > 0 Then
                                        If shortGramCode = "1" Then
                                            strMt2 = strMt2.Substring(1)
                                            Dim toGrp As String
                                            toGrp = strMt2b
                                            Dim tunnusedV As String()
                                            ' The verb order applies only when strMt2b is exactly
                                            ' "V". The gri letters come from strMt2b rather than
                                            ' from one line's class.
                                            If toGrp = "V" Then
                                                tunnusedV = satpath.Substring(1, satpath.Length - 2).Split(";"c)
                                            Else
                                                tunnusedV = clspath.Substring(1, clspath.Length - 2).Split(";"c)
                                            End If
                                            Dim tuleneLemmaV As String
                                            tuleneLemmaV = String.Empty
                                            For Each pitem As String In tunnusedV
                                                If pairlist.ContainsKey(pitem) Then
                                                    ' The same comma rule applies as in the per-line
                                                    ' write, but the type 19 and 25 corrections are not
                                                    ' made here.
                                                    If pitem = "PlG" Or pitem = "IndIpfSg3" Then
                                                        tuleneLemmaV &= ","
                                                    End If
                                                    tuleneLemmaV &= " " & pairlist(pitem)
                                                End If
                                            Next

                                            tuleneLemmaV = tuleneLemmaV.Trim

                                            tuleneLemmaV = tuleneLemmaV.Replace(CStr(Chr(26)), String.Empty).Replace(CStr(Chr(27)), String.Empty).Replace(CStr(Chr(29)), String.Empty).Replace(CStr(Chr(28)), String.Empty)

                                            Dim nodeV As XmlElement = nodeMg.SelectSingleNode("x:v | x:s", nsMgr)
                                            Dim nodeGRP As XmlElement = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "grp", xNamespace), nodeV)
                                            Dim grp_att_g As XmlAttribute = nodeGRP.SetAttributeNode(xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace))
                                            grp_att_g.Value = shortGramCode
                                            Dim nodeMFP As XmlElement = nodeGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mfp", xNamespace))
                                            Dim nodeMKG As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mkg", xNamespace))
                                            Dim nodeMK As XmlElement = nodeMKG.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mk", xNamespace))
                                            nodeMK.InnerText = suhe & tuleneLemmaV

                                            Dim nodeMT As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mt", xNamespace))
                                            Dim s1 As String
                                            s1 = strMt2.Replace(strMt2alt, splitter)
                                            If strMt2alt = "?" Then s1 &= "?"

                                            nodeMT.InnerText = s1
                                            Dim nodeGRI As XmlElement = nodeGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "gri", xNamespace))

                                            For Isl As Integer = 0 To toGrp.Length - 1
                                                Dim singleChar As Char = toGrp.Chars(Isl)
                                                Dim nodeSL As XmlElement = nodeGRI.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "sl", xNamespace))
                                                nodeSL.InnerText = getEXSSl(singleChar)
                                            Next

                                            If mitmus = "pl" Then
                                                Dim nodeVK As XmlElement = nodeMg.SelectSingleNode("x:vk", nsMgr)
                                                If nodeVK Is Nothing Then
                                                    nodeVK = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "vk", xNamespace), nodeGRP)
                                                    nodeVK.InnerText = mitmus
                                                End If
                                            End If

                                            cnt += 1
                                        End If
                                    End If
                                Else
                                    ' A non-positive rodlen writes a "000" marker and abandons the
                                    ' entry, including its remaining forms and lemmas.
                                    Console.WriteLine("{0}: 000", strMsyn)

                                    Dim node0st As XmlElement = nodeMg.SelectSingleNode("x:v | x:s", nsMgr)
                                    Dim nodeGRP As XmlElement = nodeMg.InsertBefore(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "grp", xNamespace), node0st)
                                    Dim newGRP_att_g As XmlAttribute = nodeGRP.SetAttributeNode(xmlDoc.CreateNode(XmlNodeType.Attribute, xPrefix, "g", xNamespace))
                                    newGRP_att_g.Value = shortGramCode

                                    Dim nodeMFP As XmlElement = nodeGRP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mfp", xNamespace))
                                    Dim nodeMKG As XmlElement = nodeMFP.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mkg", xNamespace))
                                    Dim nodeMK As XmlElement = nodeMKG.AppendChild(xmlDoc.CreateNode(XmlNodeType.Element, xPrefix, "mk", xNamespace))
                                    nodeMK.InnerText = "000"
                                    GoTo skip
                                End If
                            End If

                        Next
                    Next
skip:
                    ' DoEvents after every mg lets the window process messages during long runs.
                    ' The form stays disabled, so no input can start another run meanwhile.
                    Application.DoEvents()
                Next

                If shortGramCode = "2" Then
                    ' In mode "2", every mkl under any grp's mfp/mkg in the volume is removed
                    ' before saving, not only in the grp elements written by this run.
                    Dim nodeRemoveList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("x:A/x:P/x:mg/x:grp/x:mfp/x:mkg/x:mkl", nsMgr)
                    For Each nodeRemove As XmlElement In nodeRemoveList
                        nodeRemove.ParentNode.RemoveChild(nodeRemove)
                    Next
                End If

                Dim xws As XmlWriterSettings
                xws = New XmlWriterSettings
                ' The output is written without indentation.
                xws.Indent = False
                Dim xw As XmlWriter
                ' The output name uses the code and the whole volume number, so inputs such as
                ' "ex_1.xml" and "ex_1_org.xml" both write "ex_1_uus.xml", and the later one wins,
                ' while "ex_10_org.xml" writes "ex_10_uus.xml".
                xw = XmlWriter.Create(strDir & "\" & Regex.Match(strPath, "^.{0,4}\d*").Value & "_uus.xml", xws)

                xmlDoc.Save(xw)
                ' Closing the writer flushes and releases the output file before the next volume
                ' is loaded.
                xw.Close()

            Next

            ' cnt is the total over all volumes of this run.
            Console.WriteLine("Kokku lisati {0} morfoloogia kirjet.", cnt)

        Finally
            Me.Enabled = True
        End Try
        Dim srtSpan As TimeSpan
        ' The report uses only the Hours, Minutes and Seconds parts, so any whole days are not
        ' shown. If the run raised an exception, these reports are never reached.
        srtSpan = Now.Subtract(srtDate)

        Console.WriteLine()
        Console.WriteLine("OK ... " & String.Format("{0}h, {1}m, {2}s", srtSpan.Hours, srtSpan.Minutes, srtSpan.Seconds))
        Console.WriteLine()

        MsgBox("OK..." & vbNewLine & String.Format("{0}h, {1}m, {2}s", srtSpan.Hours, srtSpan.Minutes, srtSpan.Seconds))
    End Sub

End Class
