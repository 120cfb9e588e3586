' Adds morphology entries (mfp elements) to psv dictionary volumes. The user picks one or more XML
' volume files, and the first file's name and root namespace are checked. Each file is then
' rewritten: for every qualifying mg element, the headword text goes through getLemmasForSyn and
' getValtegaSqna to give lemma variants. Each variant goes through EstonianMorphology.leiaTyybid
' and paradigmaString to a text paradigm, which is parsed into a SortedList of form name to values
' and turned into gkg, mvg, mvgp and mv elements. The namespace manager, prefix and URI from the
' first file serve every file, and the count of written entries spans the whole run. Each volume
' is saved twice, indented and compact, before the next one is loaded.
Imports System.Text.RegularExpressions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything runs on the UI thread inside this handler: the dialog, the validation, the
    ''' per-file conversion and the final message. Between mg elements, the DoEvents call is what
    ''' lets the window repaint.
    ''' </summary>
    Private Sub tsmiPSVMorfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiPSVMorfo.Click
        '' põhisõnavara
        OpenDialog.FilterIndex = 3
        ' Several volumes can be chosen at once and all of them are converted in the loop below.
        ' The first one alone decides the code check and the namespace used for every file.
        OpenDialog.Multiselect = True
        OpenDialog.Title = "Sisend: köited"
        OpenDialog.FileName = String.Empty
        ' Cancelling or closing the dialog leaves every dictionary file untouched.
        If Not (OpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then Exit Sub

        Dim path, filename, taag, xmlnsep, namespaceuri As String
        Dim arv, muutvorme As Integer
        Dim algus As Date
        Dim nsManager As System.Xml.XmlNamespaceManager

        ' FileNames(0) is the first selected file. Its name and root namespace are validated here;
        ' the names of the other selected files are not checked this way.
        Dim filenameFull As String = OpenDialog.FileNames(0)
        path = String.Empty : filename = String.Empty : taag = String.Empty : xmlnsep = String.Empty : namespaceuri = String.Empty
        ' The full path must contain the platform's folder separator and the name a dot; otherwise
        ' LastIndexOf gives -1 and Substring throws. For example, "C:\data\psv1_org.xml" gives path
        ' "C:\data" and filename "psv1_org".
        path = filenameFull.Substring(0, filenameFull.LastIndexOf(IO.Path.DirectorySeparatorChar))
        filename = filenameFull.Substring(filenameFull.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

        filename = filename.Substring(0, filename.LastIndexOf("."c))

        ' The first file is loaded in full just to read its root element's prefix and namespace;
        ' the loop below loads it again from disk.
        Dim syn As New Xml.XmlDocument() : syn.Load(filenameFull)
        ' Prefix is an empty string when the root uses a default namespace. Every node created
        ' later then has no prefix but still carries the same namespace URI.
        xmlnsep = syn.DocumentElement.Prefix
        namespaceuri = syn.DocumentElement.NamespaceURI

        ' The code is the URI's last segment after the final '/', padded with '_' to three
        ' characters: a URI ending in "/psv" gives "psv", one ending in "/ss" gives "ss_". A
        ' segment longer than three characters is kept whole, so it cannot equal the
        ' three-character prefix compared below. A URI without '/' gives the whole URI.
        taag = namespaceuri.Substring(namespaceuri.LastIndexOf("/"c) + 1).PadRight(3, "_"c)

        ' A name needs at least four characters, a three-character code and a volume digit, as in
        ' "psv1" or "psv1_org".
        If filename.Length < 4 Then
            MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk peab olema köite number!"), _
                MsgBoxStyle.Critical, filename)
            Exit Sub
        Else
            Dim tp As String
            tp = filename.Substring(0, 3)
            ' The first three characters must equal the code from the namespace, so "ss_1" fits
            ' namespace ".../ss" while "psv1" does not.
            If tp <> taag Then
                MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ('{0}' != '{1}') ning neljas märk peab olema köite number!", tp, taag), _
                    MsgBoxStyle.Critical, filename)
                Exit Sub
            End If
            ' Only the fourth character is tested: "psv12_org" passes because '1' is a digit, and
            ' the rest of the number is not checked here.
            If Not Char.IsDigit(filename.Chars(3)) Then
                MsgBox(String.Format("Faili nimi peab algama sõnastiku koodiga ning neljas märk ('{0}') peab olema köite number!", filename.Chars(3)), _
                    MsgBoxStyle.Critical, filename)
                Exit Sub
            End If
        End If

        ' A name of exactly four characters, such as "psv1", is a bare code plus volume, and the
        ' user must confirm before the run goes on. StartsWith always holds at this point, since
        ' the first three characters were already matched.
        If (filename.Length = 4) And filename.StartsWith(taag) Then
            ' DefaultButton2 makes No the default answer, so pressing Enter stops the run.
            If MsgBox("Teisenduse käigus kirjutatakse ka algsed XML failid üle. " & _
                "Algfailid võiksid olla nimetatud nt 'psv1_org.xml', 'ss12_org.xml' jne! Kas jätkata?", _
                    MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Sisendfailide nimed: " & filename) <> MsgBoxResult.Yes Then
                Exit Sub '' lõpetan, kui kasutaja ei soovi algfaile üle kirjutada
            End If
        End If

        ' The name and namespace checks above accept any code, but entries are built for the psv
        ' code alone; the run stops here for every other code.
        If taag <> "psv" Then
            MsgBox("Morf. kirjeid saab tekitada siin vaid põhisõnavara sõnastiku jaoks (psv)!",
                   MsgBoxStyle.Critical, taag)
            Exit Sub
        End If

        ' The XPath queries name the namespace c, whatever prefix the first file uses. This
        ' manager, the file's prefix and namespace URI are then used for every selected file and
        ' every node created.
        nsManager = New Xml.XmlNamespaceManager(syn.NameTable)
        nsManager.AddNamespace("c", namespaceuri)

        ' The start time is taken after all dialogs, so the elapsed time reported at the end
        ' covers the conversion and not the user's answers.
        algus = Now
        ' The form stays disabled until every volume is written, and is enabled again even when
        ' the run fails.
        Me.Enabled = False
        Try
            ' These option controls are set to fixed values for the run, and the user's earlier
            ' choices are not restored afterwards.
            radVorminimi.Checked = True
            chkTuletusega.Checked = False : chkLiitsqnaga.Checked = True : chkSqnastikuga.Checked = True
            chkVäljundiMärgid.Checked = True : chkMarkSqna.Checked = True
            ' viis stays 0, so the parsing branch below always runs. märgitud stays
            ' 1, so every lemma goes through getValtegaSqna.
            Dim viis As Short = 0
            ' koodiKuju and viis are passed unchanged to paradigmaString for every variant.
            Dim koodiKuju As Short = 0
            Dim märgitud As Short = 1

            Dim algvorm_vv_pl_gr, algvorm_vv_sg_gr As String
            ' Both lists are wrapped in ';' so that Contains(";" & name & ";") matches whole form
            ' names: "SgG" matches, "Sg" does not. After the outer ';' are stripped and the text
            ' is split, the verb list gives indices 0-6 (Sup, Inf, IndPrSg3, PtsPtIps, IndIpfSg3,
            ' PtsPtPs, IndPrIps). The noun list gives indices 0-7 (ID, SgN, SgG, SgP, SgAdt, PlN,
            ' PlG, PlP). The output groups below rely on these positions.
            algvorm_vv_pl_gr = ";ID;SgN;SgG;SgP;SgAdt;PlN;PlG;PlP;" : algvorm_vv_sg_gr = ";Sup;Inf;IndPrSg3;PtsPtIps;IndIpfSg3;PtsPtPs;IndPrIps;"

            ' vahemärk1 is inserted into a form at the position the engine reports after the
            ' comma. infsep joins the several values kept for one form name in predValues; it is
            ' split again with Regex.Split, which reads "_&_" literally because it holds no
            ' pattern characters.
            Dim vahemärk1 As String = "["
            Dim infsep As String = "_&_" '' vahemärk infotükkide vahel
            ' Counts mfp elements written across all files; it is reported once, after the last
            ' volume.
            Dim cnt_valjunud_mskirjeid As Integer = 0
            ' Every selected file is processed, the first one included, and each is loaded fresh
            ' from disk.
            For Each filename2 As String In OpenDialog.FileNames

                ' Each file gets its own document, but XPath still resolves c through the manager
                ' built from the first file. A file whose root uses a different namespace URI
                ' therefore matches no nodes and gets no entries.
                syn = New System.Xml.XmlDocument() : syn.Load(filename2)

                ' path and filename are recomputed so that each volume's output lands next to its
                ' own input.
                path = filename2.Substring(0, filename2.LastIndexOf(IO.Path.DirectorySeparatorChar))
                filename = filename2.Substring(filename2.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                filename = filename.Substring(0, filename.LastIndexOf("."c))

                ' Entries left from an earlier run are removed first, but only mfp elements whose sole
                ' child element is an sl; mfp elements with more content stay. The whole list is read
                ' before any removal.
                Dim morf_kat_nodes As System.Xml.XmlNodeList = _
                    syn.DocumentElement.SelectNodes("c:A/c:P/c:mg/c:mfp[c:sl and count(*) = 1]", nsManager)
                For Each element As System.Xml.XmlElement In morf_kat_nodes.Cast(Of Xml.XmlElement).ToArray
                    element.ParentNode.RemoveChild(element)
                Next

                ' Selects mg elements of every P that has no mvt whose mvtl is 'gr', keeping only
                ' those mg that hold an m whose liik is 'y' or absent. The attribute tests use the
                ' c namespace, as GetAttribute below does.
                Dim elements_P_wo_mvtgr As System.Xml.XmlNodeList = _
                    syn.DocumentElement.SelectNodes("c:A/c:P[not(c:mvt[@c:mvtl = 'gr'])]/c:mg[c:m[@c:liik = 'y' or not(@c:liik)]]", nsManager)
                For Each element_mg As Xml.XmlElement In elements_P_wo_mvtgr
                    Dim liik As String
                    Dim pealiniSõna As String
                    Dim m_liik As Xml.XmlElement
                    ' The first m child is read, which need not be the m that satisfied the liik
                    ' filter when an mg has several.
                    m_liik = element_mg.SelectSingleNode("c:m", nsManager)

                    pealiniSõna = String.Empty
                    ' Only the m element's own text nodes are joined, so text inside its child
                    ' elements is left out of the headword.
                    For Each xtext As System.Xml.XmlNode In m_liik.SelectNodes("text()")
                        pealiniSõna = pealiniSõna & xtext.InnerText
                    Next
                    pealiniSõna = pealiniSõna.Trim()

                    liik = String.Empty
                    ' For a "y" entry only the last space-separated word is kept: "a b c" gives "c",
                    ' and with no space the whole text stays.
                    If m_liik.GetAttribute("liik", namespaceuri) = "y" Then
                        pealiniSõna = pealiniSõna.Substring(pealiniSõna.LastIndexOf(" "c) + 1)
                        ' liik "yh" becomes the kl attribute of each mfp written for this entry,
                        ' except for lemmas marked '+', which get "ls" instead.
                        liik = "yh"
                    End If
                    ' An empty result from getLemmasForSyn means there are no lemmas, and the
                    ' entry gets no mfp.
                    Dim vvar As String = getLemmasForSyn(pealiniSõna)

                    If vvar.Length <> 0 Then
                        Dim mitmus, vvv As String
                        Dim vvvm8tete As String
                        Dim liitsõnavariant, verhindex As String
                        Dim morfotekst As String

                        morfotekst = String.Empty
                        mitmus = String.Empty
                        liitsõnavariant = String.Empty
                        vvv = String.Empty
                        arv = 0
                        muutvorme = 0
                        ' sõnad0 lists the lemmas already handled for this entry between ';'
                        ' delimiters, so a lemma returned twice is processed once.
                        Dim sõnad0 As String = ";"
                        Dim katkesta As Boolean = False
                        ' pealiik keeps the entry's own kind, so the "ls" set for one '+' lemma
                        ' does not carry over to the next lemma.
                        Dim pealiik As String = liik

                        ' CChar takes the first character of MarkerStart. Text before the first
                        ' marker gives an empty piece, which the loop skips.
                        Dim words() As String = vvar.Split(CChar(EstonianMorphology.MarkerStart))
                        For Each word As String In words
                            If word = String.Empty Then Continue For
                            If sõnad0.Contains(";" & word & ";") Then Continue For Else sõnad0 += word & ";"

                            mitmus = ""
                            liitsõnavariant = ""
                            vvv = word
                            ' Markers are stripped in a fixed order: "¡", then "?", then "+". So
                            ' "¡+word" loses both markers, but "+¡word" keeps the "¡". "¡" later adds
                            ' a vk element, and "+" sets kl to "ls" for this lemma only.
                            If vvv.StartsWith("¡") Then
                                vvv = vvv.Substring(1)
                                mitmus = "pl"
                            End If
                            ' A leading '?' is dropped and has no further effect on the entry.
                            If vvv.StartsWith("?") Then vvv = vvv.Substring(1)

                            If vvv.StartsWith("+") Then
                                vvv = vvv.Substring(1) : liitsõnavariant = "+"
                            End If
                            If liitsõnavariant <> "" Then
                                liik = "ls"
                            Else
                                liik = pealiik
                            End If
                            vvvm8tete = String.Empty
                            If märgitud = 1 Then
                                ' getValtegaSqna returns the lemma's variants joined by '|', and
                                ' each is handled separately below.
                                vvvm8tete = getValtegaSqna(vvv)
                            Else
                                vvvm8tete = vvv
                            End If
                            Dim words0 As String = ";" : Dim kuvada As String = ";"

                            ' Variants repeated in that result are skipped through words0, just as
                            ' repeated lemmas are skipped through sõnad0.
                            Dim words1() As String = vvvm8tete.Split("|"c)
                            For Each word1 As String In words1
                                If words0.Contains(";" & word1 & ";") Then Continue For Else words0 += word1 + ";"

                                verhindex = String.Empty
                                ' A variant may carry its type index after its last space: "sõna
                                ' 01_S" gives the word "sõna" and the index "01_S". With no space,
                                ' the index comes from leiaTyybid below.
                                Dim pos_idx As Integer = word1.LastIndexOf(" "c)
                                If pos_idx > -1 Then
                                    verhindex = word1.Substring(pos_idx + 1).Trim() : word1 = word1.Substring(0, pos_idx).Trim()
                                End If

                                kuvada += word1 + ";"

                                morfotekst = String.Empty
                                ' leiaTyybid's return value sizes the paradigm buffer below at 110
                                ' characters per type. morfotekst, read after the call, supplies
                                ' the index when the variant brought none.
                                Dim singular_info As Short = EstonianMorphology.leiaTyybid(word1, morfotekst, märgitud)
                                arv = arv + singular_info
                                If verhindex = String.Empty Then
                                    verhindex = EstonianMorphology.Trim0(morfotekst).Trim()
                                End If

                                Dim is_loigitav As Boolean = False
                                ' is_loigitav is set only when the index joins several types with
                                ' '~' or '?' and contains one of the listed class-number pairs,
                                ' each tested as a plain substring anywhere in the index. For
                                ' example, "22_S~23_S" matches the pair 23 and 22, while
                                ' "19_S~02_S" matches none.
                                If verhindex.Contains("~") Or verhindex.Contains("?") Then
                                    If verhindex.Contains("11") And verhindex.Contains("09") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("12") And verhindex.Contains("10") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("23") And verhindex.Contains("22") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("05") And verhindex.Contains("07") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("03") And verhindex.Contains("05") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("17") And verhindex.Contains("16") Then
                                        is_loigitav = True
                                    ElseIf verhindex.Contains("18") And verhindex.Contains("17") Then
                                        is_loigitav = True
                                    End If
                                End If

                                Dim klassid As String = String.Empty
                                Dim sõnaLiik As String = String.Empty
                                Dim verh_sep As String = String.Empty
                                ' For such an index, klassid and sõnaLiik are built from its
                                ' parts, and the engine lines are later merged into one mfp
                                ' instead of one per line.
                                If is_loigitav Then
                                    Dim verh_osad() As String
                                    If verhindex.Contains("~") Then
                                        verh_sep = "~"
                                        verh_osad = verhindex.Split("~"c)
                                        For Each verh_osa As String In verh_osad
                                            ' Each part must be digits, then '_', then kind
                                            ' letters; Integer.Parse drops leading zeros. A part
                                            ' without '_' or with non-digits before it makes
                                            ' Substring or Parse throw. Only the Finally below
                                            ' handles that, so the exception leaves the handler.
                                            klassid = klassid & verh_sep & CStr(Integer.Parse(verh_osa.Substring(0, verh_osa.IndexOf("_"))))
                                            Dim osa_liik As String = verh_osa.Substring(verh_osa.IndexOf("_") + 1)
                                            ' sõnaLiik gathers each kind once, tested by
                                            ' substring: "22_S~23_S" gives "S", and parts of kinds
                                            ' "S" and "V" give "SV".
                                            If Not sõnaLiik.Contains(osa_liik) Then sõnaLiik += osa_liik
                                        Next
                                    Else
                                        verh_sep = "?"
                                        verh_osad = verhindex.Split("?"c)
                                        For Each verh_osa As String In verh_osad
                                            klassid = klassid & verh_sep & CStr(Integer.Parse(verh_osa.Substring(0, verh_osa.IndexOf("_"))))
                                            Dim osa_liik As String = verh_osa.Substring(verh_osa.IndexOf("_") + 1)
                                            If Not sõnaLiik.Contains(osa_liik) Then sõnaLiik += osa_liik
                                        Next
                                    End If
                                    ' The leading separator is cut off and every '?' becomes '~';
                                    ' then one '?' is appended when '?' split the index. So
                                    ' "22_S~23_S" gives "22~23", and "05_V?07_V" first builds
                                    ' "?5?7" and ends as "5~7?".
                                    klassid = klassid.Substring(1).Replace("?", "~")
                                    If verh_sep = "?" Then klassid += verh_sep
                                End If

                                ' Each type is given 110 characters; its product with
                                ' singular_info is the buffer length handed to paradigmaString.
                                Dim tüübiSuurus As Short = 110
                                Dim sõnaMuutevormid0 As Short

                                ' paradigmaString writes into this 10000-character buffer of NUL
                                ' characters. The size argument is CShort(singular_info * 110), which
                                ' overflows once singular_info exceeds 297 (298 * 110 = 32780 >
                                ' 32767). That OverflowException is raised inside the Try and only
                                ' skips this variant, with a line in the run's log.
                                morfotekst = New String(Chr(0), 10000)
                                Try
                                    sõnaMuutevormid0 = EstonianMorphology.paradigmaString(word1, märgitud, koodiKuju, morfotekst, CShort(singular_info * tüübiSuurus), viis)
                                Catch ex As Exception
                                    ' Any failure of the engine call drops this variant: no forms are
                                    ' counted and no entry is written, and the log names the variant.
                                    Console.WriteLine("{0}: {1}", word1, ex.Message)
                                    Continue For
                                End Try
                                ' The filled buffer is cut by Trim0 and trimmed of spaces before
                                ' it is parsed.
                                morfotekst = EstonianMorphology.Trim0(morfotekst).Trim()

                                muutvorme += sõnaMuutevormid0
                                If viis = 0 Then
                                    Dim sv_vi As Integer = 0
                                    ' A variant for which the engine reports no forms adds nothing
                                    ' and writes no mfp.
                                    If sõnaMuutevormid0 > 0 Then
                                        ' predValues maps each form name to its values joined by
                                        ' infsep, kept sorted by name. For an is_loigitav variant
                                        ' it collects across all engine lines; otherwise it is
                                        ' replaced after each line that yields an mfp.
                                        Dim predValues As SortedList = New SortedList()
                                        ' The paradigm holds one line per type, separated by '|'.
                                        ' Each line starts with a comma-separated head of class,
                                        ' kind and variant, followed by ';'-separated Name=values
                                        ' items. A line like "22,S,1;SgN=kass,4" has class "22",
                                        ' kind "S" and one SgN value. A head with fewer than three
                                        ' comma parts makes the indexing below throw.
                                        Dim lines() As String = morfotekst.Split("|"c)
                                        For lv_i As Integer = 0 To lines.GetUpperBound(0)
                                            Dim lv As String = lines(lv_i)
                                            Dim info, cls As String

                                            Dim p_elemendid1 As String() = lv.Split(";"c)
                                            Dim p_elemendid0 As String() = p_elemendid1(0).Split(","c)
                                            Dim akronüüm As String = p_elemendid0(0) & "_" & p_elemendid0(1) & " var " & p_elemendid0(2)
                                            info = p_elemendid0(1)
                                            Dim p_elemendid() As String
                                            ' Kind "V" selects the verb form list and any other
                                            ' kind selects the noun list. p_elemendid keeps that
                                            ' line's list for the mfp written from it.
                                            Select Case info
                                                Case "V"
                                                    p_elemendid = algvorm_vv_sg_gr.Substring(1, algvorm_vv_sg_gr.Length - 2).Split(";"c)
                                                Case Else
                                                    p_elemendid = algvorm_vv_pl_gr.Substring(1, algvorm_vv_pl_gr.Length - 2).Split(";"c)
                                            End Select

                                            cls = p_elemendid0(0)
                                            ' Padding turns class "2" into "02", so it can match
                                            ' the two-digit numbers of the index, as in "02_S".
                                            Dim klsx As String = cls.PadLeft(2, "0"c)

                                            ' Logs the headword and index once per engine line,
                                            ' not once per entry.
                                            Console.WriteLine("'{0}' - {1}", pealiniSõna, verhindex)
                                            ' An index that does not pass the pair test, such as
                                            ' "19_S~02_S", leaves is_loigitav False and verh_sep
                                            ' empty. String.Contains("") is always True, so this
                                            ' partial match is the branch taken. For example, index
                                            ' "19_S~02_S" with a line of class "2" and info "S" gives
                                            ' "02_S", which is contained, so the line is kept.
                                            If verhindex.Contains(verh_sep) Then
                                                If Not verhindex.Contains(klsx & "_" & info) Then
                                                    Continue For
                                                End If
                                            Else
                                                If verhindex <> klsx & "_" & info Then
                                                    Continue For
                                                End If
                                            End If

                                            ' Item 0 is the line head, and items from 1 on are
                                            ' Name=values pairs. Each pair must contain '=' or
                                            ' Substring throws.
                                            For p_lviide As Integer = 1 To p_elemendid1.GetUpperBound(0)
                                                Dim p_elemendid1l As String = p_elemendid1(p_lviide)
                                                Dim p_tyyp As String = p_elemendid1l.Substring(0, p_elemendid1l.IndexOf("="c)).Trim()
                                                ' Names outside both lists are ignored. Because both
                                                ' lists are tested, a verb line may store noun names
                                                ' and the reverse, but only names in the list chosen
                                                ' for the line's kind are written later.
                                                If algvorm_vv_pl_gr.Contains(";" & p_tyyp & ";") Or algvorm_vv_sg_gr.Contains(";" & p_tyyp & ";") Then
                                                    sv_vi += 1
                                                    Dim p_vaartused As String = p_elemendid1l.Substring(p_elemendid1l.IndexOf("="c) + 1).Trim()
                                                    ' An empty value is treated as "-,-1", which the
                                                    ' position test below turns into "-".
                                                    If p_vaartused.Length = 0 Then
                                                        p_vaartused = "-,-1"
                                                    End If
                                                    ' '~' separates alternative forms, each written as
                                                    ' text, comma, position. The first alternative is
                                                    ' stored here, and the rest are appended in the loop
                                                    ' further down.
                                                    Dim p_vaartused1() As String = p_vaartused.Split("~"c)
                                                    Dim p_vaartused2() As String = p_vaartused1(0).Split(","c)
                                                    Dim vttk As String = p_vaartused2(0)
                                                    Dim vnt As String = p_vaartused2(1)
                                                    ' With position p above 0 and a longer form,
                                                    ' vahemärk1 goes in at p: "kassi,4" gives "kass[i".
                                                    ' A form exactly p long gets '/' before its last
                                                    ' letter, but only for PlP and PlG: "kasse,5" gives
                                                    ' "kass/e". A position of 0 or less makes the form
                                                    ' "-".
                                                    If CDbl(vnt) > 0 Then
                                                        If vttk.Length > CDbl(vnt) Then
                                                            vttk = vttk.Insert(CInt(vnt), vahemärk1)
                                                        ElseIf vttk.Length = CDbl(vnt) Then
                                                            If p_tyyp = "PlP" Or p_tyyp = "PlG" Then
                                                                vttk = vttk.Insert(vttk.Length - 1, "/")
                                                            End If
                                                        End If
                                                    Else
                                                        vttk = "-"
                                                    End If
                                                    ' For an is_loigitav variant, a name already stored
                                                    ' gets the new value appended after infsep, unless
                                                    ' the value is "-" or already present. In every
                                                    ' other case Add stores it, and SortedList.Add
                                                    ' throws on a name already in the list. Without
                                                    ' is_loigitav, each name may therefore occur once
                                                    ' per line.
                                                    If is_loigitav AndAlso predValues.ContainsKey(p_tyyp) Then
                                                        If vttk <> "-" Then
                                                            Dim vttk_n0() As String = Regex.Split(predValues(p_tyyp).ToString, infsep)
                                                            If Array.IndexOf(vttk_n0, vttk) < 0 Then
                                                                predValues(p_tyyp) &= infsep + vttk
                                                            End If
                                                        End If
                                                    Else
                                                        predValues.Add(p_tyyp, vttk)
                                                    End If

                                                    ' Further alternatives are appended to the same
                                                    ' name, but only those with a position above 0, and
                                                    ' without repeating a stored value. For example,
                                                    ' "kassi,4~kasse,4" gives "kass[i_&_kass[e".
                                                    If p_vaartused1.GetUpperBound(0) > 0 Then
                                                        For lyg_i As Integer = 1 To p_vaartused1.GetUpperBound(0)
                                                            p_vaartused2 = p_vaartused1(lyg_i).Split(","c)
                                                            vttk = p_vaartused2(0)
                                                            vnt = p_vaartused2(1)
                                                            If CDbl(vnt) > 0 Then
                                                                If vttk.Length > CDbl(vnt) Then
                                                                    vttk = vttk.Insert(CInt(vnt), vahemärk1)
                                                                ElseIf vttk.Length = CDbl(vnt) Then
                                                                    If p_tyyp = "PlP" Or p_tyyp = "PlG" Then
                                                                        vttk = vttk.Insert(vttk.Length - 1, "/")
                                                                    End If
                                                                End If

                                                                '' piirame väärtuste korduvuse
                                                                Dim vttk_n0() As String = Regex.Split(predValues(p_tyyp).ToString, infsep)
                                                                If Array.IndexOf(vttk_n0, vttk) < 0 Then
                                                                    predValues(p_tyyp) &= infsep + vttk
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                End If
                                            Next
                                            ' Verb classes 27 to 31 lose IndIpfSg3, PtsPtPs and
                                            ' IndPrIps, and classes 32 to 35 lose IndPrIps.
                                            ' SortedList.Remove ignores names not present. The
                                            ' class is compared as the line gives it, without
                                            ' padding.
                                            If predValues.Count > 0 Then
                                                If info = "V" Then
                                                    If cls = "27" Or cls = "28" Or cls = "29" Or _
                                                        cls = "30" Or cls = "31" Then
                                                        predValues.Remove("IndIpfSg3")
                                                        predValues.Remove("PtsPtPs")
                                                        predValues.Remove("IndPrIps")
                                                    ElseIf cls = "32" Or cls = "33" Or cls = "34" Or _
                                                        cls = "35" Then
                                                        predValues.Remove("IndPrIps")
                                                    End If
                                                End If
                                            End If

                                            ' Without is_loigitav, each engine line that left
                                            ' values becomes its own mfp. With it, writing waits
                                            ' until all lines of the variant are merged.
                                            If Not is_loigitav And predValues.Count > 0 Then
                                                Dim mfpNode As System.Xml.XmlElement

                                                ' InsertBefore with Nothing as the reference appends
                                                ' the new mfp as the last child of mg, after any
                                                ' existing content.
                                                mfpNode = CType(element_mg.InsertBefore(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mfp", namespaceuri), Nothing), System.Xml.XmlElement)
                                                Dim au As Xml.XmlAttribute = mfpNode.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "g", namespaceuri), Xml.XmlAttribute))
                                                au.Value = "g"
                                                ' kl is written only for a non-empty kind: "yh" for
                                                ' y entries, "ls" for '+' lemmas, and no attribute
                                                ' otherwise.
                                                If liik <> "" Then
                                                    Dim aux As Xml.XmlAttribute = mfpNode.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "kl", namespaceuri), Xml.XmlAttribute))
                                                    aux.Value = liik
                                                End If

                                                Dim sek As Xml.XmlElement

                                                ' Class 41 gets a single gkg holding only the list's
                                                ' first name: ID for nouns, Sup for verbs.
                                                If cls = "41" Then
                                                    sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                    Dim alt_sek As String = p_elemendid(0)
                                                    Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                    Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                    Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                    myxc.Value = alt_sek
                                                    ' Each stored value becomes an mvgp with one mv, and
                                                    ' "-" values are skipped. An mvg or gkg left without
                                                    ' children is removed, so no empty groups are saved.
                                                    For Each alamvariant As String In Regex.Split(skv, infsep)
                                                        If alamvariant <> "-" Then
                                                            Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                            Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                            xsek3.InnerText = alamvariant
                                                        End If
                                                    Next
                                                    If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                    If Not sek.HasChildNodes Then sek.ParentNode.RemoveChild(sek)
                                                ElseIf info = "V" Then
                                                    sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                    ' Verb forms at indices 0-3 (Sup, Inf, IndPrSg3,
                                                    ' PtsPtIps) go into a first gkg that has no gkn
                                                    ' attribute.
                                                    For alizi_ver As Integer = 0 To 3
                                                        Dim alt_sek As String = p_elemendid(alizi_ver)
                                                        Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                        Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                        Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                        myxc.Value = alt_sek
                                                        For Each alamvariant As String In Regex.Split(skv, infsep)
                                                            If alamvariant <> "-" Then
                                                                Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                xsek3.InnerText = alamvariant
                                                            End If
                                                        Next
                                                        If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                    Next
                                                    ' Indices 4-6 go into a gkg marked gkn "lv". Names
                                                    ' removed for classes 27-35, or never produced, give
                                                    ' Nothing and are skipped. For classes 27-31 this
                                                    ' gkg ends empty and is removed.
                                                    sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                    Dim xauX As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                    xauX.Value = "lv"
                                                    For lisa_vaartus_vorm As Integer = 4 To p_elemendid.GetUpperBound(0)
                                                        Dim alt_sek As String = p_elemendid(lisa_vaartus_vorm)
                                                        Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                        If skv IsNot Nothing Then
                                                            Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                            Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                            myxc.Value = alt_sek
                                                            For Each alamvariant As String In Regex.Split(skv, infsep)
                                                                If alamvariant <> "-" Then
                                                                    Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                    Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                    xsek3.InnerText = alamvariant
                                                                End If
                                                            Next
                                                            If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                        End If
                                                    Next
                                                    If Not sek.HasChildNodes Then sek.ParentNode.RemoveChild(sek)
                                                Else
                                                    ' Noun forms at indices 1-4 (SgN, SgG, SgP, SgAdt)
                                                    ' form the gkn "sg" group; ID at index 0 is not
                                                    ' written for nouns outside class 41.
                                                    sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                    Dim xauX As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                    xauX.Value = "sg"
                                                    For lisa_vaartus_vorm As Integer = 1 To 4
                                                        Dim alt_sek As String = p_elemendid(lisa_vaartus_vorm)
                                                        Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                        ' A name whose stored value is just "-" gets no mvg
                                                        ' at all.
                                                        If skv <> "-" Then
                                                            Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                            Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                            myxc.Value = alt_sek
                                                            For Each alamvariant As String In Regex.Split(skv, infsep)
                                                                If alamvariant <> "-" Then
                                                                    Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                    Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                    xsek3.InnerText = alamvariant
                                                                End If
                                                            Next
                                                            If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                        End If
                                                    Next

                                                    ' Indices 5-7 (PlN, PlG, PlP) form the gkn "pl"
                                                    ' group, with the same skipping of "-" and removal
                                                    ' of empty groups.
                                                    sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                    Dim xauY As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                    xauY.Value = "pl"
                                                    For lisa_vaartus_vorm As Integer = 5 To p_elemendid.GetUpperBound(0)
                                                        Dim alt_sek As String = p_elemendid(lisa_vaartus_vorm)
                                                        Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                        If skv <> "-" Then
                                                            Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                            Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                            myxc.Value = alt_sek
                                                            For Each alamvariant As String In Regex.Split(skv, infsep)
                                                                If alamvariant <> "-" Then
                                                                    Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                    Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                    xsek3.InnerText = alamvariant
                                                                End If
                                                            Next
                                                            If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                        End If
                                                    Next
                                                    If Not sek.HasChildNodes Then sek.ParentNode.RemoveChild(sek)
                                                End If
                                                ' mt holds the class number as the engine gave it.
                                                ' One sl follows per character of the kind, so kind
                                                ' "S" gives a single sl.
                                                Dim xsek0 As System.Xml.XmlElement = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mt", namespaceuri)), System.Xml.XmlElement)
                                                xsek0.InnerText = cls
                                                For p_lviide As Integer = 0 To info.Length - 1
                                                    Dim xsek1 As System.Xml.XmlElement = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "sl", namespaceuri)), System.Xml.XmlElement)
                                                    xsek1.InnerText = CStr(info(p_lviide))
                                                Next

                                                ' For a lemma marked '¡', a vk element with text
                                                ' "pl" and attribute g is put before all other
                                                ' children of the mfp.
                                                If mitmus = "pl" Then
                                                    Dim ke As Xml.XmlElement = CType(mfpNode.InsertBefore(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "vk", namespaceuri), mfpNode.FirstChild), Xml.XmlElement)
                                                    Dim uusv As Xml.XmlAttribute = ke.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "g", namespaceuri), Xml.XmlAttribute))
                                                    uusv.Value = "g"
                                                    ke.InnerText = mitmus
                                                End If

                                                ' The count is raised and predValues is replaced, so
                                                ' the next engine line of this variant starts with
                                                ' no stored forms.
                                                cnt_valjunud_mskirjeid += 1
                                                predValues = New SortedList()
                                            End If
                                        Next
                                        ' The merged mfp for an is_loigitav variant uses sõnaLiik
                                        ' to choose the list. Only exactly "V" picks the verb
                                        ' list, so a mixed "SV" uses the noun groups.
                                        If is_loigitav AndAlso predValues.Count > 0 Then
                                            Dim klss1 As String = sõnaLiik
                                            Dim p_elemendidL() As String

                                            Select Case klss1
                                                Case "V"
                                                    p_elemendidL = algvorm_vv_sg_gr.Substring(1, algvorm_vv_sg_gr.Length - 2).Split(";"c)
                                                Case Else
                                                    p_elemendidL = algvorm_vv_pl_gr.Substring(1, algvorm_vv_pl_gr.Length - 2).Split(";"c)
                                            End Select

                                            Dim mfpNode As System.Xml.XmlElement

                                            ' The layout follows the per-line mfp, except that
                                            ' class 41 has no special case here and mt carries
                                            ' klassid, such as "22~23" or "5~7?".
                                            mfpNode = CType(element_mg.InsertBefore(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mfp", namespaceuri), Nothing), System.Xml.XmlElement)
                                            Dim au As Xml.XmlAttribute = mfpNode.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "g", namespaceuri), Xml.XmlAttribute))
                                            au.Value = "g"
                                            If liik <> "" Then
                                                Dim aux As Xml.XmlAttribute = mfpNode.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "kl", namespaceuri), Xml.XmlAttribute))
                                                aux.Value = liik
                                            End If
                                            Dim sek As Xml.XmlElement
                                            If klss1 = "V" Then
                                                sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                For alizi_ver As Integer = 0 To 3
                                                    Dim alt_sek As String = p_elemendidL(alizi_ver)
                                                    Dim skv As String = CType(predValues.Item(key:=alt_sek), String)

                                                    Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                    Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                    myxc.Value = alt_sek
                                                    For Each alamvariant As String In Regex.Split(skv, infsep)
                                                        If alamvariant <> "-" Then
                                                            Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                            Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                            xsek3.InnerText = alamvariant
                                                        End If
                                                    Next
                                                    If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                Next
                                                sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                Dim xauX As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                xauX.Value = "lv"
                                                For lisa_vaartus_vorm As Integer = 4 To p_elemendidL.GetUpperBound(0)
                                                    Dim alt_sek As String = p_elemendidL(lisa_vaartus_vorm)
                                                    Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                    If skv IsNot Nothing Then
                                                        Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                        Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                        myxc.Value = alt_sek
                                                        For Each alamvariant As String In Regex.Split(skv, infsep)
                                                            If alamvariant <> "-" Then
                                                                Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                xsek3.InnerText = alamvariant
                                                            End If
                                                        Next
                                                        If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                    End If
                                                Next
                                                If Not sek.HasChildNodes Then sek.ParentNode.RemoveChild(sek)

                                            Else
                                                sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                Dim xauX As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                xauX.Value = "sg"
                                                For lisa_vaartus_vorm As Integer = 1 To 4
                                                    Dim alt_sek As String = p_elemendidL(lisa_vaartus_vorm)
                                                    Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                    If skv <> "-" Then
                                                        Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                        Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                        myxc.Value = alt_sek
                                                        For Each alamvariant As String In Regex.Split(skv, infsep)
                                                            If alamvariant <> "-" Then
                                                                Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                xsek3.InnerText = alamvariant
                                                            End If
                                                        Next
                                                        If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                    End If
                                                Next

                                                sek = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "gkg", namespaceuri)), Xml.XmlElement)
                                                Dim xauY As Xml.XmlAttribute = sek.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "gkn", namespaceuri), Xml.XmlAttribute))
                                                xauY.Value = "pl"
                                                For lisa_vaartus_vorm As Integer = 5 To p_elemendidL.GetUpperBound(0)
                                                    Dim alt_sek As String = p_elemendidL(lisa_vaartus_vorm)
                                                    Dim skv As String = CType(predValues.Item(key:=alt_sek), String)
                                                    If skv <> "-" Then
                                                        Dim xsek1 As Xml.XmlElement = CType(sek.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvg", namespaceuri)), Xml.XmlElement)
                                                        Dim myxc As Xml.XmlAttribute = xsek1.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "vn", namespaceuri), Xml.XmlAttribute))
                                                        myxc.Value = alt_sek
                                                        For Each alamvariant As String In Regex.Split(skv, infsep)
                                                            If alamvariant <> "-" Then
                                                                Dim xsek2 As Xml.XmlElement = CType(xsek1.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mvgp", namespaceuri)), Xml.XmlElement)
                                                                Dim xsek3 As Xml.XmlElement = CType(xsek2.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mv", namespaceuri)), Xml.XmlElement)
                                                                xsek3.InnerText = alamvariant
                                                            End If
                                                        Next
                                                        If Not xsek1.HasChildNodes Then xsek1.ParentNode.RemoveChild(xsek1)
                                                    End If
                                                Next
                                                If Not sek.HasChildNodes Then sek.ParentNode.RemoveChild(sek)
                                            End If

                                            Dim mtNode As System.Xml.XmlElement = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "mt", namespaceuri)), System.Xml.XmlElement)
                                            mtNode.InnerText = klassid
                                            ' One sl is written per character of sõnaLiik: "SV"
                                            ' gives sl "S" and then sl "V".
                                            For p_lviide As Integer = 0 To klss1.Length - 1
                                                Dim x1 As System.Xml.XmlElement = CType(mfpNode.AppendChild(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "sl", namespaceuri)), System.Xml.XmlElement)
                                                x1.InnerText = CStr(klss1(p_lviide))
                                            Next

                                            If mitmus = "pl" Then
                                                Dim x2 As System.Xml.XmlElement = CType(mfpNode.InsertBefore(syn.CreateNode(Xml.XmlNodeType.Element, xmlnsep, "vk", namespaceuri), mfpNode.FirstChild), System.Xml.XmlElement)
                                                Dim xax As Xml.XmlAttribute = x2.SetAttributeNode(CType(syn.CreateNode(Xml.XmlNodeType.Attribute, xmlnsep, "g", namespaceuri), Xml.XmlAttribute))
                                                xax.Value = "g"
                                                x2.InnerText = mitmus
                                            End If

                                            ' A merged entry counts once, however many engine
                                            ' lines fed it.
                                            cnt_valjunud_mskirjeid += 1
                                        End If
                                    Else
                                        katkesta = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If katkesta Then Exit For
                        Next
                    End If
                    ' Lets the window process pending messages after each mg element, while the
                    ' form itself stays disabled.
                    Application.DoEvents()
                Next

                Dim xmlSet As New Xml.XmlWriterSettings
                Dim xmlWr As Xml.XmlWriter
                ' xmlSet is reused for both writers, with Indent switched off before the second
                ' writer is created.
                xmlSet.Indent = True
                ' Outputs go next to the input, named from the code and the whole volume number:
                ' "psv1_org.xml" gives "psv1_uus_i.xml" (indented) and "psv1_uus.xml" (compact), and
                ' "psv10_org.xml" gives "psv10_uus_i.xml" and "psv10_uus.xml". Inputs of the same
                ' volume write to the same files, so the last one wins.
                xmlWr = Xml.XmlWriter.Create(path & "\" & Regex.Match(filename, "^.{0,4}\d*").Value & "_uus_i.xml", xmlSet)
                syn.Save(xmlWr)
                ' Each writer is closed before the next is created, so both files are complete on
                ' disk when the next volume is loaded.
                xmlWr.Close()
                xmlSet.Indent = False
                xmlWr = Xml.XmlWriter.Create(path & "\" & Regex.Match(filename, "^.{0,4}\d*").Value & "_uus.xml", xmlSet)
                syn.Save(xmlWr)
                xmlWr.Close()

            Next
            ' The total is printed once for the whole run, after the last volume is saved.
            Console.WriteLine("Kokku lisati {0} morfoloogia kirjet.", cnt_valjunud_mskirjeid)
        Finally
            Me.Enabled = True
        End Try

        ' Hours excludes whole days, so a run longer than 24 hours shows only the remainder.
        Dim kestus As TimeSpan = Now.Subtract(algus)
        Console.WriteLine() : Console.WriteLine("OK ... " & String.Format("{0}h, {1}m, {2}s", kestus.Hours, kestus.Minutes, kestus.Seconds)) : Console.WriteLine()
        ' A run that throws goes through the Finally, which enables the form again, and never
        ' reaches this message.
        MsgBox("OK..." & vbCrLf & _
               String.Format("{0}h, {1}m, {2}s", kestus.Hours, kestus.Minutes, kestus.Seconds))
    End Sub

End Class
