Imports System.Xml

''' <summary>
''' Each test writes a small dictionary XML file into the folder from Ui.Kaust and clicks a menu
''' item of the form from Ui.Peaaken inside Ui.Run. It then checks the returned messages and the XML
''' written beside the input: inputs are named with _org.xml and outputs are read under the same
''' name with _uus.
''' </summary>
Public Class DictionaryTests

    ''' <summary>
    ''' Base namespace URI. köide appends the dictionary code to it, so each test file's root
    ''' namespace ends in vsl, ex, psv or sp.
    ''' </summary>
    Private Const ns As String = "http://www.dictionary.example/"

    ''' <summary>
    ''' Writes a file whose root is eesliide:sr and prefixes every element and marked attribute in
    ''' sisu with eesliide, so tests can write bodies without prefixes. It returns the full path.
    ''' </summary>
    Private Shared Function köide(ByVal kaust As String, ByVal nimi As String, ByVal eesliide As String, ByVal kood As String, ByVal sisu As String) As String
        Dim fail As String = Path.Combine(kaust, nimi)
        ' The replacement order matters. With z, every "<" first becomes "<z:", which turns "</m>"
        ' into "<z:/m>", and the second replace repairs that to "</z:m>". Then " @" marks
        ' attributes, so "<mvt @mvtl=..." becomes "<c:mvt c:mvtl=...". Body text must contain no
        ' other "<" or " @".
        File.WriteAllText(fail, "<" & eesliide & ":sr xmlns:" & eesliide & "=""" & ns & kood & """>" & sisu.Replace("<", "<" & eesliide & ":").Replace("<" & eesliide & ":/", "</" & eesliide & ":").Replace(" @", " " & eesliide & ":") & "</" & eesliide & ":sr>")
        Return fail
    End Function

    ''' <summary>
    ''' Teated is cleared before the click and copied out after it, so the result holds only this
    ''' run's messages. The test fails here if Ui.Vastamata is not 0 after the click.
    ''' </summary>
    Private Shared Function käivita(ByVal punkt As ToolStripMenuItem, ByVal fail As String, ByVal ParamArray vastused() As Func(Of Form, Boolean)) As String()
        Dim f = Global.belviTor.My.MyProject.Forms.frmMain
        Ui.Teated.Clear()
        Ui.Vasta(Ui.Fail(f.OpenDialog, fail))
        Ui.Vasta(vastused)
        punkt.PerformClick()
        Assert.Equal(0, Ui.Vastamata)
        Return Ui.Teated.ToArray
    End Function

    Private Shared Function loe(ByVal fail As String) As XmlDocument
        Dim dok As New XmlDocument
        dok.Load(fail)
        Return dok
    End Function

    Private Shared Function tekst(ByVal dok As XmlDocument, ByVal xpath As String) As String
        Dim m As New XmlNamespaceManager(dok.NameTable)
        ' Only the root's own prefix is registered, so xpath must use the same prefix that köide
        ' was given (z, x, c or p).
        m.AddNamespace(dok.DocumentElement.Prefix, dok.DocumentElement.NamespaceURI)
        ' Cast is needed because XmlNodeList is not generic. Document order is kept, so
        ' "kõrv|22~23|S" lists the grg children as they appear.
        Return String.Join("|", dok.SelectNodes(xpath, m).Cast(Of XmlNode).Select(Function(n) n.InnerText))
    End Function

    <Fact>
    Public Sub Vsl_LisabGrgIgaleLugemile()
        Dim kaust As String = Ui.Kaust()
        Dim fail As String = köide(kaust, "vsl1_org.xml", "z", "vsl",
            "<A><P>" &
            "<mg><m>banaan</m><s>puuvili</s></mg>" &
            "<mg><m>analüüsima</m><v>uurima</v></mg>" &
            "<mg><m>kõrv</m></mg>" &
            "<mg><m>xyzq</m><etg>x</etg></mg>" &
            "<mg><m>kalale</m></mg>" &
            "<mg><m>ana lüüs</m></mg><mg><m>banaani-</m></mg>" &
            "<mg><m>kala</m><grg><mv>olemas</mv></grg></mg>" &
            "</P></A>")
        ' Declared outside the lambda so the text from the first run can be compared after Ui.Run
        ' returns.
        Dim esimene As String = Nothing
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   ' Only the first line of the first message is compared; the text is cut at the
                   ' first carriage return.
                   Assert.Equal("OK...", käivita(f.MorfKirjeteLisamineToolStripMenuItem, fail, Ui.Teade())(0).Split(CChar(vbCr))(0))
                   esimene = File.ReadAllText(Path.Combine(kaust, "vsl1_uus.xml"))
                   Assert.Equal("OK...", käivita(f.MorfKirjeteLisamineToolStripMenuItem, fail, Ui.Teade())(0).Split(CChar(vbCr))(0))
                   ' Ebaõnnestunud salvestuse järel on aken jälle kasutatav.
                   Directory.CreateDirectory(Path.Combine(kaust, "vsl2_uus.xml"))
                   File.Copy(fail, Path.Combine(kaust, "vsl2_org.xml"))
                   ' vsl2_org.xml maps to vsl2_uus.xml, which now exists as a directory. Writing a
                   ' file at a directory path throws UnauthorizedAccessException in .NET. No
                   ' responders are passed here.
                   Assert.Throws(Of UnauthorizedAccessException)(Sub() käivita(f.MorfKirjeteLisamineToolStripMenuItem, Path.Combine(kaust, "vsl2_org.xml")))
                   Assert.True(f.Enabled)
               End Sub)
        ' A second run on unchanged input must produce the same file text as the first.
        Assert.Equal(esimene, File.ReadAllText(Path.Combine(kaust, "vsl1_uus.xml")))
        Dim dok = loe(Path.Combine(kaust, "vsl1_uus.xml"))
        Assert.Equal("banaan|22|S", tekst(dok, "//z:mg[z:m = 'banaan']/z:grg/*"))
        ' The only s element, banaan's, must be immediately preceded by the new grg.
        Assert.Equal("grg", dok.SelectSingleNode("//*[local-name() = 's']").PreviousSibling.LocalName)
        Assert.Equal("analüüsi[ma|27|V", tekst(dok, "//z:mg[z:m = 'analüüsima']/z:grg/*"))
        ' Two types for one word come as one value joined by "~", not as two grg elements.
        Assert.Equal("kõrv|22~23|S", tekst(dok, "//z:mg[z:m = 'kõrv']/z:grg/*"))
        Assert.Equal("###", tekst(dok, "//z:mg[z:m = 'xyzq']/z:grg/z:mv"))
        Assert.Equal("000", tekst(dok, "//z:mg[z:m = 'kalale']/z:grg/z:mv"))
        ' Exactly one value may come back. So kala keeps its existing grg unchanged, and "ana
        ' lüüs" and "banaani-" get no grg at all; an empty one would add another "|" item.
        Assert.Equal("olemas", tekst(dok, "//z:grg[../z:m = 'kala' or ../z:m = 'ana lüüs' or ../z:m = 'banaani-']"))
    End Sub

    <Fact>
    Public Sub ExEpf_TäidabTüüpide19Ja25Grp()
        Dim kaust As String = Ui.Kaust()
        Dim fail As String = köide(kaust, "ex_1_org.xml", "x", "ex",
            "<A><P>" &
            "<mg><m>õpik</m><grp><mfp><mkg><mk/><mkl>vana</mkl></mkg><mt>19</mt></mfp></grp><v>textbook</v></mg>" &
            "<mg><m>küünal</m><grp><mfp><mkg><mk/></mkg><mt>25</mt></mfp></grp></mg>" &
            "<mg><m>xyzq</m><grp><mfp><mt>19</mt></mfp></grp></mg>" &
            "<mg><m>kalale</m><grp><mfp><mt>25</mt></mfp></grp></mg>" &
            "<mg><m>kala</m><grp><mfp><mkg><mk/><mkl>jääb</mkl></mkg><mt>01</mt></mfp></grp></mg>" &
            "</P></A>")
        Dim esimene As String = Nothing
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   Assert.Equal("OK...", käivita(f.MorfKirjeteLisamineEXToolStripMenuItem, fail, Ui.Teade())(0).Split(CChar(vbCr))(0))
                   esimene = File.ReadAllText(Path.Combine(kaust, "ex_1_uus.xml"))
                   Assert.Equal("OK...", käivita(f.MorfKirjeteLisamineEXToolStripMenuItem, fail, Ui.Teade())(0).Split(CChar(vbCr))(0))
               End Sub)
        Assert.Equal(esimene, File.ReadAllText(Path.Combine(kaust, "ex_1_uus.xml")))
        Dim dok = loe(Path.Combine(kaust, "ex_1_uus.xml"))
        ' The filled mk is one space-separated string of forms with "-," in the fourth slot, and
        ' the old mkl text is not part of it.
        Assert.Equal("õpik õpik[u õpik[ut -, õpik[ute õpik[uid", tekst(dok, "//x:mg[x:m = 'õpik']/x:grp/x:mfp/x:mkg/x:mk"))
        ' The next two asserts select only grp with g = 2, so xyzq and kalale must carry that
        ' attribute too.
        Assert.Equal("2", tekst(dok, "//x:mg[x:m = 'õpik']/x:grp/@x:g"))
        Assert.Equal("küünal küün[la küünal[t -, küünal[de küün[laid", tekst(dok, "//x:mg[x:m = 'küünal']/x:grp/x:mfp/x:mkg/x:mk"))
        Assert.Equal("###", tekst(dok, "//x:mg[x:m = 'xyzq']/x:grp[@x:g = '2']/x:mfp/x:mkg/x:mk"))
        Assert.Equal("000", tekst(dok, "//x:mg[x:m = 'kalale']/x:grp[@x:g = '2']/x:mfp/x:mkg/x:mk"))
        ' No mkl may remain anywhere, including kala's, whose type is 01 rather than 19 or 25.
        Assert.Equal(0, dok.GetElementsByTagName("x:mkl").Count)
    End Sub

    <Fact>
    Public Sub Psv_AsendabSlMfpUuteMuutevormidega()
        Dim kaust As String = Ui.Kaust()
        Dim fail As String = köide(kaust, "psv10_org.xml", "c", "psv",
            "<A><P>" &
            "<mg><m>tähis</m><mfp><sl>S</sl></mfp></mg>" &
            "<mg><m>kõndima</m></mg>" &
            "<mg><m>kala</m><mfp><sl>S</sl><mt>01</mt></mfp></mg>" &
            "</P><P><mvt @mvtl=""gr""/><mg><m>õpik</m><mfp><sl>S</sl></mfp></mg></P></A>")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   käivita(f.tsmiPSVMorfo, fail, Ui.Teade())
               End Sub)
        ' One run writes two outputs, and both must pass the same checks.
        For Each nimi As String In New String() {"psv10_uus_i.xml", "psv10_uus.xml"}
            Dim dok = loe(Path.Combine(kaust, nimi))
            ' tähis ends with two mfp elements, of types 19 and 2; only the first is checked for
            ' the sg and pl form groups.
            Assert.Equal("19|2", tekst(dok, "//c:mg[c:m = 'tähis']/c:mfp/c:mt"))
            Assert.Equal("tähis|tähis[e|tähis[t|tähise[d|tähis[te|tähis[eid", tekst(dok, "//c:mg[c:m = 'tähis']/c:mfp[1]/c:gkg/c:mvg/c:mvgp/c:mv"))
            Assert.Equal("sg|pl", tekst(dok, "//c:mg[c:m = 'tähis']/c:mfp[1]/c:gkg/@c:gkn"))
            Assert.Equal("28|27", tekst(dok, "//c:mg[c:m = 'kõndima']/c:mfp/c:mt"))
            Assert.Equal("kõndi[ma|kõndi[da|kõn[nib|kõn[nitud", tekst(dok, "//c:mg[c:m = 'kõndima']/c:mfp[1]/c:gkg/c:mvg/c:mvgp/c:mv"))
            ' The original mfp text S01 stays first. The second mfp's forms, type 1 and S run
            ' together because InnerText joins descendant text without separators; its type is 1,
            ' not 01.
            Assert.Equal("S01|kalakalakalakala[dkala[dekal[u1S", tekst(dok, "//c:mg[c:m = 'kala']/c:mfp"))
            ' õpik follows an mvt with mvtl gr in the second P, and its mfp text (S in the input)
            ' must be empty or gone.
            Assert.Equal("", tekst(dok, "//c:mg[c:m = 'õpik']/c:mfp"))
        Next
    End Sub

    <Fact>
    Public Sub SpSõnaliigid_IndeksistPärisnimestJaMootorist()
        Dim kaust As String = Ui.Kaust()
        Dim fail As String = köide(kaust, "sp_1_org.xml", "p", "sp",
            "<A>" &
            "<mg><mag><m>ahoi</m></mag></mg><mg><mag><m>ehkkí</m></mag></mg>" &
            "<mg><mag><m>kala</m></mag><sl>adj</sl><dg>x</dg></mg>" &
            "<mg><mag><m>Tallinn</m></mag></mg>" &
            "<mg><mag><m @mm=""1"">raud</m></mag><sl>subst</sl><sl>pref</sl></mg>" &
            "<t><lag><ml>laulma</ml></lag></t>" &
            "<mg><mag><m>xyzq</m></mag><tühi/></mg>" &
            "</A>")
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   käivita(f.SõnaliigidSPToolStripMenuItem, fail, Ui.Teade())
                   ' The same failed-save check as in the vsl test, here through sp_2_uus.xml.
                   Directory.CreateDirectory(Path.Combine(kaust, "sp_2_uus.xml"))
                   File.Copy(fail, Path.Combine(kaust, "sp_2_org.xml"))
                   Assert.Throws(Of UnauthorizedAccessException)(Sub() käivita(f.SõnaliigidSPToolStripMenuItem, Path.Combine(kaust, "sp_2_org.xml")))
                   Assert.True(f.Enabled)
               End Sub)
        Dim dok = loe(Path.Combine(kaust, "sp_1_uus.xml"))
        Assert.Equal("I", tekst(dok, "//p:mg[p:mag/p:m = 'ahoi']/p:sl[@p:ge = 'g']"))
        Assert.Equal("J", tekst(dok, "//p:mg[p:mag/p:m = 'ehkkí']/p:sl"))
        ' kala already had sl adj. The result holds sl with ge = e and text A plus a new sl2 with
        ' S, and the union returns them in document order.
        Assert.Equal("A|S", tekst(dok, "//p:mg[p:mag/p:m = 'kala']/p:sl[@p:ge = 'e'] | //p:mg[p:mag/p:m = 'kala']/p:sl2"))
        ' The new sl2 must come directly before the existing dg.
        Assert.Equal("dg", dok.SelectSingleNode("//*[local-name() = 'sl2']").NextSibling.LocalName)
        Assert.Equal("H", tekst(dok, "//p:mg[p:mag/p:m = 'Tallinn']/p:sl"))
        Assert.Equal("S", tekst(dok, "//p:mg[p:mag/p:m = 'raud']/p:sl"))
        ' Every mm attribute and tühi element is removed, and raud's two sl elements (subst, pref)
        ' end as a single S.
        Assert.Equal(0, dok.SelectNodes("//@*[local-name() = 'mm'] | //*[local-name() = 'tühi']").Count)
        ' laulma sits under t/lag/ml rather than mg/mag/m, and its sl goes directly under t.
        Assert.Equal("V", tekst(dok, "//p:t/p:sl"))
        ' An unmatched word gets "#" here, not "###" as in the other handlers.
        Assert.Equal("#", tekst(dok, "//p:mg[p:mag/p:m = 'xyzq']/p:sl"))
    End Sub

    <Fact>
    Public Sub KõikKäsitlejad_KeelduvadValestNimestJaTeisestSõnastikust()
        Dim kaust As String = Ui.Kaust()
        Dim vale = köide(kaust, "abc1_org.xml", "z", "vsl", "<A/>")
        Dim psv = köide(kaust, "psv1_org.xml", "c", "psv", "<A/>")
        Dim vsl = köide(kaust, "vsl1.xml", "z", "vsl", "<A/>")
        Dim vslOrg = köide(kaust, "vsl1_org.xml", "z", "vsl", "<A/>")
        Dim teated As New List(Of String)
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   For Each punkt In New ToolStripMenuItem() {f.MorfKirjeteLisamineToolStripMenuItem, f.MorfKirjeteLisamineEXToolStripMenuItem, f.tsmiPSVMorfo, f.SõnaliigidSPToolStripMenuItem}
                       teated.Add(käivita(punkt, vale, Ui.Teade())(0))
                       ' The psv handler gets the vsl file and every other handler gets the psv
                       ' file, so each one sees another dictionary.
                       teated.Add(käivita(punkt, If(punkt Is f.tsmiPSVMorfo, vslOrg, psv), Ui.Teade())(0))
                       ' The third run passes Ui.Teade with DialogResult.No on vsl1.xml, which
                       ' lacks _org, and expects the message about overwriting the original XML
                       ' files.
                       teated.Add(käivita(punkt, vsl, Ui.Teade(DialogResult.No))(0))
                   Next
               End Sub)
        ' Four items times three runs gives 12 messages, grouped per item: 3*i is the name
        ' message, 3*i+1 the dictionary message and 3*i+2 the overwrite message. So indices 1, 4,
        ' 7 and 10 belong to vsl, EX, PSV and SP in loop order.
        Assert.Equal(12, teated.Count)
        For i As Integer = 0 To 3
            ' The name message is identical for all four handlers, and its 'vsl' matches the code
            ' in abc1_org.xml's namespace, not each handler's dictionary.
            Assert.Equal("Faili nimi peab algama sõnastiku koodiga ('abc' != 'vsl') ning neljas märk peab olema köite number!", teated(3 * i))
            Assert.StartsWith("Teisenduse käigus kirjutatakse ka algsed XML failid üle.", teated(3 * i + 2))
        Next
        Assert.Equal("Morf. kirjeid saab tekitada siin vaid võõrsõnade leksikonis (vsl)!", teated(1))
        Assert.Equal("Morf. kirjeid saab tekitada siin vaid Eesti-X, EPF baasis (ex_, epf)!", teated(4))
        Assert.Equal("Morf. kirjeid saab tekitada siin vaid põhisõnavara sõnastiku jaoks (psv)!", teated(7))
        Assert.Equal("See siin tahab sõnaperedes lisada sõnaliike ('psv')!", teated(10))
        ' The folder still holds only the four input files, so no refused run wrote any output.
        Assert.Equal(4, Directory.GetFiles(kaust).Length)
    End Sub

End Class
