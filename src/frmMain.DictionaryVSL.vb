' Adds morphology groups (grg elements) to the entries of foreign-word lexicon (vsl) XML volumes
' picked in a file dialog, and writes each volume to a new "_uus.xml" file in the same folder. The
' first picked file is checked: the last segment of its root namespace URI is the dictionary code,
' which must equal the first three characters of the file name and be "vsl", and the fourth
' character must be a digit. Each selected entry's lemma goes through getLemmasForSyn,
' getValtegaSqna and EstonianMorphology routines, which yield paradigm rows. The rows are parsed
' into a SortedList keyed by form name, pruned of forms that repeat others, and written as grg
' with mv, mt and sl children. Entries with no lemma match get "###", and those with no paradigm
' get "000".
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole conversion on the UI thread, file by file and entry by entry, and shows the
    ''' elapsed time at the end.
    ''' </summary>
    Private Sub MorfKirjeteLisamineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MorfKirjeteLisamineToolStripMenuItem.Click
        OpenDialog.FilterIndex = 3
        OpenDialog.Multiselect = True

        OpenDialog.Title = "Sisend: köited"
        ' Clearing the name keeps the previous selection from being offered as the default.
        OpenDialog.FileName = String.Empty

        Dim drTulemus As DialogResult
        drTulemus = OpenDialog.ShowDialog()

        If drTulemus <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' Only the first selected file is used to check names and read the namespace. The other
        ' files are loaded in the loop without these checks.
        Dim strFailInin As String = OpenDialog.FileNames(0)
        Dim strFailinimi, strFailiKaust, strFailTäielik, strSõnastikuKood, strNamespaceURI, strNamespacePrefix As String
        strFailiKaust = String.Empty
        strFailTäielik = String.Empty
        strFailinimi = String.Empty
        strSõnastikuKood = String.Empty
        strNamespacePrefix = String.Empty
        strNamespaceURI = String.Empty
        ' Splits the path into folder, file name and name without extension. For
        ' "C:\d\vsl1_org.xml" this gives "C:\d", "vsl1_org.xml" and "vsl1_org".
        strFailiKaust = strFailInin.Substring(0, strFailInin.LastIndexOf(IO.Path.DirectorySeparatorChar))
        strFailTäielik = strFailInin.Substring(strFailInin.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
        strFailinimi = strFailTäielik.Substring(0, strFailTäielik.LastIndexOf("."))

        Dim xmlDok As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        ' With no resolver, Load does not fetch external DTDs or entities.
        xmlDok.XmlResolver = Nothing
        xmlDok.Load(strFailInin)
        strNamespacePrefix = xmlDok.DocumentElement.Prefix
        strNamespaceURI = xmlDok.DocumentElement.NamespaceURI
        ' Takes the text after the last "/" of the root namespace URI and pads it to three
        ' characters with "_". A URI ending in "/vsl" gives "vsl", and one ending in "/ss" gives
        ' "ss_".
        strSõnastikuKood = strNamespaceURI.Substring(strNamespaceURI.LastIndexOf("/") + 1).PadRight(3, "_"c)

        ' Needs at least the three-letter code plus a volume digit. This check also keeps the
        ' Substring and Chars(3) calls below within range.
        If strFailinimi.Length < 4 Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk peab olema köite number!"), _
                   MsgBoxStyle.Critical, strFailinimi)
            Exit Sub
        End If
        Dim strSõnastikukoodFailis As String
        ' For "vsl1_org", the first three characters "vsl" must equal the code taken from the
        ' namespace.
        strSõnastikukoodFailis = strFailinimi.Substring(0, 3)
        If strSõnastikukoodFailis <> strSõnastikuKood Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ('{0}' != '{1}') " & _
                                 "ning neljas märk peab olema köite number!", strSõnastikukoodFailis, strSõnastikuKood), _
                   MsgBoxStyle.Critical, strFailinimi)
            Exit Sub
        End If
        ' The fourth character is the volume digit, for example "1" in "vsl1_org".
        If Char.IsDigit(strFailinimi.Chars(3)) = False Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk ('{0}') peab olema köite number!", _
                                 strFailinimi.Chars(3)), _
                   MsgBoxStyle.Critical, strFailinimi)
            Exit Sub
        End If
        ' After the check above, StartsWith is already true, so this asks for confirmation only
        ' when the name is exactly the code plus one digit, such as "vsl1". Any answer other than
        ' Yes stops the run.
        If strFailinimi.Length = 4 And strFailinimi.StartsWith(strSõnastikuKood) Then
            drTulemus = MsgBox("Teisenduse käigus kirjutatakse ka algsed XML failid üle. Algfailid " _
                                   & "võiksid olla nimetatud nt 'psv1_org.xml', 'ss12_org.xml' jne! Kas jätkata?", _
                               MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, _
                               "Sisendfailide nimed: " & strFailinimi)
            If drTulemus <> Windows.Forms.DialogResult.Yes Then Exit Sub
        End If
        ' The name checks run first, so a file from another dictionary is reported as a name
        ' mismatch before it reaches this test.
        If strSõnastikuKood <> "vsl" Then
            MsgBox("Morf. kirjeid saab tekitada siin vaid võõrsõnade leksikonis (vsl)!", MsgBoxStyle.Critical, strSõnastikuKood)
            Exit Sub
        End If
        Dim xmlNsManager As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlDok.NameTable)
        ' The URI comes from the first file only, so every other selected volume must use the
        ' same namespace. The queries below name it "z", whatever prefix the file uses.
        xmlNsManager.AddNamespace("z", strNamespaceURI)
        Dim dtmAlgus As DateTime = Now
        ' Disabling the form stops the user from starting the handler again while
        ' Application.DoEvents below processes messages after each entry.
        Me.Enabled = False
        ' The form is enabled again even when the run fails.
        Try
            ' The option controls on the form are set to fixed values before the run starts.
            radVorminimi.Checked = True
            chkTuletusega.Checked = False
            chkLiitsqnaga.Checked = True
            chkSqnastikuga.Checked = True
            chkVäljundiMärgid.Checked = True
            chkMarkSqna.Checked = True
            ' viis = 0 selects the paradigm branch below, and märgitud = 1 selects
            ' getValtegaSqna.
            Dim viis As Short = 0
            Dim koodiKuju As Short = 0
            Dim märgitud As Short = 1
            ' Both lists are wrapped in ";" so that Contains(";" & name & ";") matches whole names
            ' only. With the outer ";" removed and split, they also give the order in which forms
            ' are written: ID, SgN, SgG, SgP, SgAdt, PlP for nouns, and Sup, Inf, IndPrSg3,
            ' IndIpfSg3, PtsPtIps for verbs.
            Dim strS6naliikegaM As String = ";ID;SgN;SgG;SgP;SgAdt;PlP;"
            Dim strTeguseliigegaM As String = ";Sup;Inf;IndPrSg3;IndIpfSg3;PtsPtIps;"
            ' Counts grg elements that carry real forms. The "###" and "000" placeholders are not
            ' counted.
            Dim intKokku As Integer = 0
            For Each strFailitee As String In OpenDialog.FileNames
                ' Each volume is parsed again, including the first one, which was loaded above
                ' only to read its namespace.
                xmlDok = New System.Xml.XmlDocument
                xmlDok.XmlResolver = Nothing
                xmlDok.Load(strFailitee)
                strFailiKaust = strFailitee.Substring(0, strFailitee.LastIndexOf(IO.Path.DirectorySeparatorChar))
                strFailTäielik = strFailitee.Substring(strFailitee.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                strFailinimi = strFailTäielik.Substring(0, strFailTäielik.LastIndexOf("."))
                ' Entries that already have a grg are skipped, so running again on an output file
                ' adds no second grg.
                Dim mgs As System.Xml.XmlNodeList = xmlDok.DocumentElement.SelectNodes( _
                          "z:A/z:P/z:mg" & _
                          "[not(z:grg)]" & _
                          "[z:m[@z:liik = 'jl' or not(@z:liik)]]" & _
                          "[not(z:m/@z:zs = 'z')]" & _
                          "[not(z:vk = 'pn')]", xmlNsManager)

                Dim strSqnaga, strLemma As String
                Dim mgNode As System.Xml.XmlElement
                Dim mNode As System.Xml.XmlElement
                Dim nodKid As System.Xml.XmlNode
                For Each mgNode In mgs
                    ' The query guarantees at least one z:m, so mNode is never Nothing here. It is
                    ' the first m, which need not be the one that matched the liik test.
                    mNode = CType(mgNode.SelectSingleNode("z:m", xmlNsManager), System.Xml.XmlElement)
                    strLemma = String.Empty
                    ' "text()" takes only the direct text children of m, so text inside child
                    ' elements of m is left out of the lemma.
                    For Each nodKid In mNode.SelectNodes("text()")
                        strLemma = strLemma & nodKid.InnerText
                    Next
                    strLemma = strLemma.Trim
                    ' Lemmas with a space, or ending in "-" or "+", are skipped and get no grg.
                    ' Because they still have no grg, they are selected again on a later run.
                    If strLemma.IndexOf(" ") > -1 Then GoTo LABELmg2
                    If strLemma.EndsWith("-") Or strLemma.EndsWith("+") Then GoTo LABELmg2
                    strSqnaga = getLemmasForSyn(strLemma)
                    Dim grgNode, mvgNode As Xml.XmlElement
                    ' An empty result means no lemma match. The entry gets a grg whose mv holds
                    ' "###", and the lemma is logged to the console.
                    If strSqnaga.Length = 0 Then
                        Console.WriteLine("{0}: ###", strLemma)
                        Dim mgNd As Xml.XmlElement
                        ' The grg is placed before the first of these children. If there is none,
                        ' mgNd is Nothing and InsertBefore appends the grg at the end of mg.
                        mgNd = CType(mgNode.SelectSingleNode( _
                               "z:etg | z:v2 | z:v | z:s | z:ths | z:lyhg | z:mvtg", xmlNsManager), Xml.XmlElement)
                        grgNode = CType(mgNode.InsertBefore(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                        "grg", strNamespaceURI), mgNd), Xml.XmlElement)
                        mvgNode = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                  "mv", strNamespaceURI)), Xml.XmlElement)
                        mvgNode.InnerText = "###"
                    Else
                        Dim strVaste, strVormiSqna, strVormike, strTüüp_ As String
                        Dim intTyyp As Short
                        Dim flagTyyp As String
                        Dim sqnad, tyybid, toekirjad, tüüp As String
                        tyybid = String.Empty
                        toekirjad = String.Empty
                        flagTyyp = String.Empty
                        tüüp = String.Empty
                        Dim ssh As Int32 = 0
                        Dim paradigmaPikkus As Int32 = 0
                        sqnad = ";"
                        ' CChar keeps only the first character of MarkerStart, so the matches are
                        ' split on that single character, and empty pieces are skipped below.
                        Dim vasted As String() = strSqnaga.Split(CChar(EstonianMorphology.MarkerStart))
                        For Each strVaste In vasted
                            If strVaste = String.Empty Then Continue For
                            ' sqnad starts as ";" and collects each match as ";x;". A repeated
                            ' match is skipped. The test uses the raw text, so "+x" and "x" are
                            ' both processed.
                            If sqnad.Contains(";" & strVaste & ";") Then Continue For
                            sqnad = sqnad & strVaste & ";"
                            toekirjad = ""
                            flagTyyp = ""
                            tüüp = strVaste
                            ' Leading marks are removed in the order "¡", "?", "+". The "+" is
                            ' kept in flagTyyp and later put in front of the mv text, so "+abc" is
                            ' looked up as "abc" and its mv starts with "+".
                            If strVaste.StartsWith("¡") Then
                                strVaste = strVaste.Substring(1)
                                toekirjad = "pl"
                            End If
                            If strVaste.StartsWith("?") Then
                                strVaste = strVaste.Substring(1)
                            End If
                            If strVaste.StartsWith("+") Then
                                strVaste = strVaste.Substring(1)
                                flagTyyp = "+"
                            End If
                            strVormiSqna = String.Empty
                            If märgitud = 1 Then
                                strVormiSqna = getValtegaSqna(strVaste)
                            Else
                                'yks tugevustaandeline "+", mis osutab käändevormile
                                strVormiSqna = strVaste
                            End If
                            Dim nähtudVormid, nähtudVariandid As String
                            nähtudVormid = ";"
                            nähtudVariandid = ";"
                            ' getValtegaSqna returns forms separated by "|". An identical form
                            ' string is processed only once per match.
                            For Each strVormike In strVormiSqna.Split("|"c)
                                If nähtudVormid.Contains(";" & strVormike & ";") Then Continue For
                                nähtudVormid = nähtudVormid & strVormike & ";"
                                strTüüp_ = String.Empty
                                Dim intIndex As Integer
                                ' A form may carry its type after the last space. For "word 22_S",
                                ' the type is "22_S" and the word is "word".
                                intIndex = strVormike.LastIndexOf(" ")
                                If intIndex > -1 Then
                                    strTüüp_ = strVormike.Substring(intIndex + 1).Trim
                                    strVormike = strVormike.Substring(0, intIndex).Trim
                                End If

                                ' Once the type is split off, the bare word is checked again, so
                                ' "word 22_S" and "word 23_S" together yield only the first.
                                If nähtudVariandid.Contains(";" & strVormike & ";") Then Continue For
                                nähtudVariandid = nähtudVariandid & strVormike & ";"
                                tyybid = String.Empty
                                ' leiaTyybid is called even when the form already carries a type,
                                ' because its count intTyyp is needed for the paradigmaString call
                                ' below.
                                intTyyp = EstonianMorphology.leiaTyybid(strVormike, tyybid, märgitud)
                                ssh = ssh + intTyyp
                                ' A type given after the space takes precedence over the one from
                                ' leiaTyybid.
                                If strTüüp_ = String.Empty Then strTüüp_ = EstonianMorphology.Trim0(tyybid).Trim

                                Dim flagLibamine As Boolean = False
                                ' Types joined by "~" or "?" are merged into one grg only when
                                ' they contain one of these code pairs, for example "09" with "11"
                                ' or "22" with "23". These are substring tests, so a code is found
                                ' anywhere in the type string.
                                If strTüüp_.Contains("~") Or strTüüp_.Contains("?") Then
                                    If strTüüp_.Contains("11") And strTüüp_.Contains("09") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("12") And strTüüp_.Contains("10") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("23") And strTüüp_.Contains("22") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("05") And strTüüp_.Contains("07") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("03") And strTüüp_.Contains("05") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("17") And strTüüp_.Contains("16") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("18") And strTüüp_.Contains("17") Then
                                        flagLibamine = True
                                    ElseIf strTüüp_.Contains("19") And strTüüp_.Contains("02") Then
                                        flagLibamine = True
                                    End If
                                End If
                                Dim sõnaliigid, koodid, strBaasvariant As String
                                koodid = String.Empty : sõnaliigid = String.Empty : strBaasvariant = String.Empty
                                If flagLibamine = True Then
                                    Dim tüübiosad As String()
                                    ' If the type has both "~" and "?", it is split on "~" and
                                    ' that marker is used.
                                    If strTüüp_.Contains("~") Then
                                        strBaasvariant = "~"
                                        Dim oneVariantv, variantsona As String
                                        tüübiosad = strTüüp_.Split("~"c)
                                        For Each oneVariantv In tüübiosad
                                            ' Takes the class after the first "_". If a part has
                                            ' no "_", IndexOf returns -1 and the whole part is
                                            ' taken.
                                            variantsona = oneVariantv.Substring(oneVariantv.IndexOf("_") + 1)
                                            ' A class already contained in the string is not added
                                            ' again, so "22_S~23_S" gives "S" and "22_S~23_A"
                                            ' gives "SA".
                                            If Not sõnaliigid.Contains(variantsona) Then
                                                sõnaliigid = sõnaliigid & variantsona
                                            End If
                                        Next oneVariantv
                                    Else
                                        strBaasvariant = "?"
                                        Dim oneVariantv, variantsona As String
                                        tüübiosad = strTüüp_.Split("?"c)
                                        For Each oneVariantv In tüübiosad
                                            variantsona = oneVariantv.Substring(oneVariantv.IndexOf("_") + 1)
                                            If Not sõnaliigid.Contains(variantsona) Then
                                                sõnaliigid = sõnaliigid & variantsona
                                            End If
                                        Next oneVariantv
                                    End If
                                End If
                                Dim tüübiSuurus As Int16
                                tüübiSuurus = 110
                                ' tyybid is refilled with 10000 NUL characters to serve as the
                                ' output buffer for paradigmaString. The fifth argument is the
                                ' leiaTyybid count times 110.
                                tyybid = New String(ChrW(0), 10000)
                                Dim tyyp0 As Int16
                                tyyp0 = EstonianMorphology.paradigmaString(strVormike, märgitud, koodiKuju, tyybid, intTyyp * tüübiSuurus, viis)
                                tyybid = EstonianMorphology.Trim0(tyybid).Trim
                                ' tyyp0 greater than zero means rows were returned. Otherwise the
                                ' else branch further down writes "000".
                                paradigmaPikkus = paradigmaPikkus + tyyp0

                                If viis = 0 Then
                                    Dim i0 As Integer = 0
                                    If tyyp0 > 0 Then
                                        ' map1 maps a form name to its display text. It lives
                                        ' across all rows of one form: when not merging it is
                                        ' replaced after each written row, and when merging it
                                        ' collects every row.
                                        Dim map1 As New Collections.SortedList
                                        ' Rows are separated by "|". Each row reads
                                        ' "code,class,variant;Name=form,pos~form,pos;...", for
                                        ' example "22,S,1;SgN=maja,3;PlP=maju,3~majasid,3".
                                        Dim tahed As String() = tyybid.Split("|"c)
                                        Dim taht1 As String
                                        Dim iTaht, m0, i As Integer
                                        For iTaht = 0 To tahed.GetUpperBound(0)
                                            taht1 = tahed(iTaht)
                                            Dim osadTaht As String() = taht1.Split(";"c)
                                            Dim tmOsad As String() = osadTaht(0).Split(","c)
                                            Dim tvm As String = tmOsad(0) & "_" & tmOsad(1) & " var " & tmOsad(2)
                                            Dim strVormiLiik As String = tmOsad(1) 'vormiliik_
                                            Dim tg As String()
                                            ' The class field "V" picks the verb form order. Every
                                            ' other class uses the noun order.
                                            If strVormiLiik = "V" Then
                                                tg = strTeguseliigegaM.Substring(1, strTeguseliigegaM.Length - 2).Split(";"c)
                                            Else
                                                tg = strS6naliikegaM.Substring(1, strS6naliikegaM.Length - 2).Split(";"c)
                                            End If
                                            Dim vormiliigikood As String = tmOsad(0) 'liigikood_
                                            Dim strKood As String = vormiliigikood

                                            ' Each later field is "Name=value". A field without
                                            ' "=" would make the Substring call throw.
                                            For m0 = 1 To osadTaht.GetUpperBound(0)
                                                Dim tamb As String = osadTaht(m0)
                                                Dim tv As String = tamb.Substring(0, tamb.IndexOf("=")).Trim
                                                ' A name is accepted if it is in either list,
                                                ' whatever the row's class. Only names in the row's
                                                ' own order list tg are written later.
                                                If strS6naliikegaM.Contains(";" & tv & ";") Or strTeguseliigegaM.Contains(";" & tv & ";") Then
                                                    i0 = i0 + 1
                                                    Dim tahtvormivariant As String = tamb.Substring(tamb.IndexOf("=") + 1).Trim
                                                    ' An empty value is treated as "-,-1", which becomes
                                                    ' "-" below and is left out of the output.
                                                    If tahtvormivariant.Length = 0 Then tahtvormivariant = "-,-1"
                                                    Dim variandid As String() = tahtvormivariant.Split("~"c)
                                                    Dim tvl As String() = variandid(0).Split(","c)
                                                    Dim ttv As String = tvl(0)
                                                    Dim tv_ As String = tvl(1)
                                                    ' A positive position inserts "[" at that index when
                                                    ' the form is longer than it, so "maja,3" gives
                                                    ' "maj[a". A zero or negative position turns the
                                                    ' form into "-".
                                                    If CDbl(tv_) > 0 Then
                                                        If ttv.Length > CDbl(tv_) Then
                                                            ttv = ttv.Insert(CType(tv_, Integer), "[")
                                                        End If
                                                    Else
                                                        ttv = "-"
                                                    End If
                                                    ' When merging, a name already in the list from an
                                                    ' earlier row gets " ~ form" appended, unless that
                                                    ' exact form is already one of its space-separated
                                                    ' pieces or is "-".
                                                    If flagLibamine = True AndAlso map1.ContainsKey(tv) Then
                                                        If ttv <> "-" Then
                                                            Dim osad3 As String()
                                                            osad3 = map1(tv).ToString.Split(" "c)
                                                            If Array.IndexOf(osad3, ttv) < 0 Then
                                                                map1(tv) &= " ~ " & ttv
                                                            End If
                                                        End If
                                                    Else
                                                        ' SortedList.Add throws on a key that is already
                                                        ' present, so an unmerged row must not name the same
                                                        ' form twice.
                                                        map1.Add(tv, ttv)
                                                    End If
                                                    If variandid.GetUpperBound(0) > 0 Then 'Kui esineb variante
                                                        ' Further variants of a value are added only when
                                                        ' their position is positive. They are not checked
                                                        ' for duplicates, and variants with a zero or
                                                        ' negative position are dropped.
                                                        For i = 1 To variandid.GetUpperBound(0)
                                                            tvl = variandid(i).Split(","c)
                                                            ttv = tvl(0)
                                                            tv_ = tvl(1)
                                                            If CDbl(tv_) > 0 Then
                                                                If ttv.Length > CDbl(tv_) Then
                                                                    ttv = ttv.Insert(CType(tv_, Integer), "[")
                                                                End If
                                                                map1(tv) &= " ~ " & ttv
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Next m0

                                            If map1.Count > 0 Then
                                                Dim tav As String
                                                For Each tav In tg
                                                    If map1.ContainsKey(tav) Then
                                                        ' For codes 17, 18, 22, 23 and 24 with two PlP
                                                        ' variants, the last character of the second variant
                                                        ' is added to the code. PlP "a[i ~ b[e" with code
                                                        ' "22" gives "22e".
                                                        If (vormiliigikood = "17" Or vormiliigikood = "18" Or vormiliigikood = "22" Or vormiliigikood = "23" Or vormiliigikood = "24") _
                                                           AndAlso tav = "PlP" AndAlso map1(tav).ToString.Contains(" ~ ") Then
                                                            Dim ce As String = System.Text.RegularExpressions.Regex.Split(CStr(map1(tav)), " ~ ")(1)
                                                            strKood &= ce.Chars(ce.Length - 1)
                                                        End If
                                                        ' For codes 1, 2, 3, 5 and 7, a PlP ending in "eid"
                                                        ' once "[" is removed, together with an SgG ending
                                                        ' in "i", adds "e", so "3" becomes "3e". This reads
                                                        ' map1("SgG") directly, so SgG must be present.
                                                        If (vormiliigikood = "1" Or vormiliigikood = "2" Or vormiliigikood = "3" Or vormiliigikood = "5" Or vormiliigikood = "7") _
                                                           AndAlso tav = "PlP" _
                                                           AndAlso (map1(tav).ToString.Replace("[", String.Empty).EndsWith("eid") And map1("SgG").ToString.EndsWith("i")) Then
                                                            strKood &= "e"
                                                        End If
                                                        If vormiliigikood = "26" AndAlso tav = "PlP" AndAlso map1(tav).ToString.Contains(" ~ ") Then
                                                            strKood &= "i"
                                                        End If
                                                        ' For verb codes 37 and 38, an IndIpfSg3 ending in
                                                        ' "i" adds "i" to the code.
                                                        If (vormiliigikood = "37" Or vormiliigikood = "38") AndAlso tav = "IndIpfSg3" Then
                                                            If map1(tav).EndsWith("i") Then
                                                                strKood &= "i"
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                ' Code "41" skips all pruning, so it keeps IndIpfSg3
                                                ' or PlP and any repeated forms.
                                                If vormiliigikood <> "41" Then
                                                    If strVormiLiik = "V" Then
                                                        ' IndIpfSg3 is used only for the code suffix above
                                                        ' and is never written.
                                                        map1.Remove("IndIpfSg3")
                                                        ' Each value is cut at its first "[" before
                                                        ' comparing. A key read here that is missing gives
                                                        ' Nothing, and ToString on it throws, so Sup, Inf,
                                                        ' IndPrSg3 and PtsPtIps must all be present.
                                                        Dim tmpss0 As String = map1("PtsPtIps").ToString
                                                        If tmpss0.IndexOf("[") > -1 Then
                                                            tmpss0 = tmpss0.Substring(0, tmpss0.IndexOf("["))
                                                        End If
                                                        Dim sup As String = map1("Sup").ToString
                                                        If sup.IndexOf("[") > -1 Then
                                                            sup = sup.Substring(0, sup.IndexOf("["))
                                                        End If
                                                        Dim iPsg3 As String = map1("IndPrSg3").ToString
                                                        If iPsg3.IndexOf("[") > -1 Then
                                                            iPsg3 = iPsg3.Substring(0, iPsg3.IndexOf("["))
                                                        End If
                                                        Dim inf As String = map1("Inf").ToString
                                                        If inf.IndexOf("[") > -1 Then
                                                            inf = inf.Substring(0, inf.IndexOf("["))
                                                        End If
                                                        ' A form equal to an earlier form in the order is
                                                        ' dropped, so a PtsPtIps matching Sup, IndPrSg3 or
                                                        ' Inf is removed. The comparisons use the text
                                                        ' before "[", including any " ~ " variants that
                                                        ' follow it.
                                                        If tmpss0 = sup Then
                                                            map1.Remove("PtsPtIps")
                                                        ElseIf tmpss0 = iPsg3 Then
                                                            map1.Remove("PtsPtIps")
                                                        ElseIf tmpss0 = inf Then
                                                            map1.Remove("PtsPtIps")
                                                        End If
                                                        If iPsg3 = sup Then
                                                            map1.Remove("IndPrSg3")
                                                        End If
                                                        If inf = sup Then
                                                            map1.Remove("Inf")
                                                        End If
                                                    Else
                                                        ' PlP is used only for the code suffix above. SgP,
                                                        ' SgAdt, SgG and SgN must all be present, because
                                                        ' they are read without a check.
                                                        map1.Remove("PlP")
                                                        Dim tmpss1 As String = map1("SgP").ToString
                                                        If tmpss1.IndexOf("[") > -1 Then
                                                            tmpss1 = tmpss1.Substring(0, tmpss1.IndexOf("["))
                                                        End If
                                                        Dim tmpss2 As String = map1("SgAdt").ToString
                                                        If tmpss2.IndexOf("[") > -1 Then
                                                            tmpss2 = tmpss2.Substring(0, tmpss2.IndexOf("["))
                                                        End If
                                                        ' SgAdt is dropped when it matches SgP. SgP is
                                                        ' dropped when it matches SgG or SgN. SgG is dropped
                                                        ' when it matches SgN. With SgN "maja", SgG "maja"
                                                        ' and SgP "maja[t", SgP and SgG are removed and only
                                                        ' SgN remains of the three.
                                                        If tmpss2 = tmpss1 Then
                                                            map1.Remove("SgAdt")
                                                        End If
                                                        Dim sgg As String = map1("SgG").ToString
                                                        If sgg.IndexOf("[") > -1 Then
                                                            sgg = sgg.Substring(0, sgg.IndexOf("["))
                                                        End If
                                                        Dim sgn As String = map1("SgN").ToString
                                                        If sgn.IndexOf("[") > -1 Then
                                                            sgn = sgn.Substring(0, sgn.IndexOf("["))
                                                        End If
                                                        If tmpss1 = sgg Then
                                                            map1.Remove("SgP")
                                                        ElseIf tmpss1 = sgn Then
                                                            map1.Remove("SgP")
                                                        End If
                                                        If sgg = sgn Then
                                                            map1.Remove("SgG")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' koodid gathers marker and code per row, for
                                            ' example "~22~23". When not merging, the marker is
                                            ' empty and koodid is not written.
                                            koodid = koodid & strBaasvariant & strKood
                                            ' Without merging, each row with forms gets its own
                                            ' grg, so one entry can receive several grg elements.
                                            If Not flagLibamine AndAlso map1.Count > 0 Then
                                                Dim strFinal As String
                                                strFinal = String.Empty
                                                Dim tav As String
                                                ' Forms are joined with spaces in the order of tg,
                                                ' and "-" values are left out.
                                                For Each tav In tg
                                                    If map1.ContainsKey(tav) AndAlso map1(tav) <> "-" Then
                                                        strFinal &= " " & map1(tav)
                                                    End If
                                                Next
                                                strFinal = strFinal.Trim
                                                ' Removes the control characters U+001A to U+001D
                                                ' from the text.
                                                strFinal = strFinal.Replace(ChrW(&H1A), String.Empty) _
                                                                    .Replace(ChrW(&H1B), String.Empty) _
                                                                    .Replace(ChrW(&H1D), String.Empty) _
                                                                    .Replace(ChrW(&H1C), String.Empty)
                                                Dim mgn As Xml.XmlElement = CType(mgNode.SelectSingleNode( _
                                                                                  "z:etg | z:v2 | z:v | z:s | z:ths | z:lyhg | z:mvtg", xmlNsManager), Xml.XmlElement)
                                                Dim mtgNodee As Xml.XmlElement
                                                Dim svNodee As Xml.XmlElement
                                                ' Each new grg goes directly before the same
                                                ' reference child, so several grg elements stay in
                                                ' the order they were created.
                                                grgNode = CType(mgNode.InsertBefore(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                                "grg", strNamespaceURI), mgn), Xml.XmlElement)
                                                svNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                                "mv", strNamespaceURI)), Xml.XmlElement)
                                                svNodee.InnerText = flagTyyp & strFinal
                                                mtgNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                                 "mt", strNamespaceURI)), Xml.XmlElement)
                                                mtgNodee.InnerText = strKood
                                                Dim ct As Integer
                                                ' Writes one sl element per character of the class
                                                ' field, so "SA" gives two sl elements.
                                                For ct = 0 To strVormiLiik.Length - 1
                                                    Dim ec As Char = strVormiLiik.Chars(ct)
                                                    Dim slNodee As Xml.XmlElement
                                                    slNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                               "sl", strNamespaceURI)), Xml.XmlElement)
                                                    slNodee.InnerText = ec
                                                Next ct
                                                intKokku = intKokku + 1
                                                ' A fresh list keeps the next row's forms from
                                                ' mixing with the ones just written.
                                                map1 = New Collections.SortedList
                                            End If
                                        Next iTaht
                                        ' When merging, a single grg is written after all rows,
                                        ' from the merged list and the collected codes.
                                        If flagLibamine AndAlso map1.Count > 0 Then
                                            ' Drops the leading marker, so "~22~23" becomes
                                            ' "22~23".
                                            koodid = koodid.Substring(1)
                                            Dim strLiik As String = sõnaliigid
                                            Dim tüüp0() As String
                                            ' Only a class string of exactly "V" uses the verb
                                            ' order. A mixed string such as "SV" uses the noun
                                            ' order.
                                            If strLiik = "V" Then
                                                tüüp0 = strTeguseliigegaM.Substring(1, strTeguseliigegaM.Length - 2).Split(";"c)
                                            Else
                                                tüüp0 = strS6naliikegaM.Substring(1, strS6naliikegaM.Length - 2).Split(";"c)
                                            End If
                                            Dim strTõmmis As String
                                            strTõmmis = String.Empty
                                            For Each tav0 As String In tüüp0
                                                If map1.ContainsKey(tav0) AndAlso map1(tav0) <> "-" Then
                                                    strTõmmis &= " " & map1(tav0)
                                                End If
                                            Next
                                            strTõmmis = strTõmmis.Trim
                                            strTõmmis = strTõmmis.Replace(ChrW(&H1A), String.Empty) _
                                                                .Replace(ChrW(&H1B), String.Empty) _
                                                                .Replace(ChrW(&H1D), String.Empty) _
                                                                .Replace(ChrW(&H1C), String.Empty)
                                            Dim mgn As Xml.XmlElement = CType(mgNode.SelectSingleNode( _
                                                                              "z:etg | z:v2 | z:v | z:s | z:ths | z:lyhg | z:mvtg", xmlNsManager), Xml.XmlElement)
                                            Dim mtgNodee As Xml.XmlElement
                                            Dim svNodee As Xml.XmlElement
                                            grgNode = CType(mgNode.InsertBefore(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                            "grg", strNamespaceURI), mgn), Xml.XmlElement)
                                            svNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                            "mv", strNamespaceURI)), Xml.XmlElement)
                                            svNodee.InnerText = flagTyyp & strTõmmis
                                            mtgNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                             "mt", strNamespaceURI)), Xml.XmlElement)
                                            mtgNodee.InnerText = koodid
                                            Dim de As Integer
                                            ' The sl elements come from the class parts collected
                                            ' from the type string, not from the rows.
                                            For de = 0 To strLiik.Length - 1
                                                Dim sl As Char = strLiik.Chars(de)
                                                Dim slNodee As Xml.XmlElement
                                                slNodee = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                          "sl", strNamespaceURI)), Xml.XmlElement)
                                                slNodee.InnerText = sl
                                            Next de
                                            intKokku += 1
                                        End If
                                    Else
                                        ' No paradigm for this form. A "000" grg is written and
                                        ' the GoTo leaves every remaining form and match of this
                                        ' entry unprocessed.
                                        Console.WriteLine("{0}: 000", strLemma)
                                        Dim mgNd0 As Xml.XmlElement
                                        mgNd0 = CType(mgNode.SelectSingleNode( _
                                                "z:etg | z:v2 | z:v | z:s | z:ths | z:lyhg | z:mvtg", xmlNsManager), Xml.XmlElement)
                                        grgNode = CType(mgNode.InsertBefore(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                        "grg", strNamespaceURI), mgNd0), Xml.XmlElement)
                                        mvgNode = CType(grgNode.AppendChild(xmlDok.CreateNode(Xml.XmlNodeType.Element, strNamespacePrefix, _
                                                  "mv", strNamespaceURI)), Xml.XmlElement)
                                        mvgNode.InnerText = "000"
                                        GoTo LABELmg2
                                    End If
                                ElseIf viis = 1 Then
                                End If
                            Next strVormike
                        Next strVaste
                    End If
LABELmg2:
                    ' Processes pending window messages after each entry so the UI keeps
                    ' repainting during a long run.
                    Application.DoEvents()
                Next
                '******************************* XML failide sama↓
                Dim mySettings As New Xml.XmlWriterSettings
                ' Without indentation, no whitespace is added to the output.
                mySettings.Indent = False
                Dim myXmlWriter As Xml.XmlWriter
                ' The output is named from the code and the whole volume number, so "vsl1_org"
                ' gives "vsl1_uus.xml" and "vsl10_org" gives "vsl10_uus.xml".
                myXmlWriter = Xml.XmlWriter.Create(strFailiKaust & "\" & System.Text.RegularExpressions.Regex.Match(strFailinimi, "^.{0,4}\d*").Value & "_uus.xml", mySettings)
                xmlDok.Save(myXmlWriter)
                myXmlWriter.Close()
            Next strFailitee

            ' Reports how many grg elements with real forms were added across all volumes.
            Console.WriteLine("Kokku lisati {0} morfoloogia kirjet.", intKokku)
        Finally
            ' If an exception occurs, the form is enabled again and the exception propagates, so
            ' the timing lines below are skipped.
            Me.Enabled = True
        End Try
        ' Elapsed time is measured from before the first file was processed. Hours, minutes and
        ' seconds are shown separately, so any whole days are not displayed.
        Dim ts As TimeSpan = Now.Subtract(dtmAlgus)
        Console.WriteLine()
        Console.WriteLine("OK ... " & String.Format("{0}h, {1}m, {2}s", ts.Hours, _
            ts.Minutes, ts.Seconds))
        Console.WriteLine()
        MsgBox("OK..." & vbCrLf & String.Format("{0}h, {1}m, {2}s", ts.Hours, _
            ts.Minutes, ts.Seconds))
    End Sub

End Class
