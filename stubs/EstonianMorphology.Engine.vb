' ASEAINE (stand-in): Windowsis kutsub programm siin olevaid liikmeid natiivsest eesti keele
' morfoloogiamootorist, mida selles masinas pole. See fail on lihtne asendus: väike leksikon
' (leksikon.txt programmi kaustas), mille vormid tuletatakse põhivormidest, fcodes.ini
' vormikoodid ja typedet.exc tüübituvastuse erandid. Puhvrid käituvad nagu natiivse kutse
' puhul: sisend on puhvri tekst kuni esimese NUL-märgini, vastus kirjutatakse puhvri algusse
' koos NUL-märgiga ja puhvri pikkus ei muutu.
Imports System.IO
Imports System.Text

Partial Module EstonianMorphology

    Private Class Paradigma
        Public Lemma As String ' välte- ja rõhumärkidega
        Public Tüüp As String
        Public Liik As String
        Public TuletusTüvi As String = String.Empty
        ' vormilühend, vorm, tüve pikkus
        Public Vormid As New List(Of String())
    End Class

    Private Class Lugemine
        Public Lemma As String
        Public Tüübid As String
    End Class

    Private Const käändeLõpud As String = "Ill=sse;In=s;El=st;All=le;Ad=l;Abl=lt;Tr=ks;Ter=ni;Es=na;Ab=ta;Kom=ga"

    Private sTuletusega, sLiitsqna, sSqnastikuga, sMarksqna, sVxljundvorm As Short
    Private leksikon As List(Of Paradigma)
    ' lemmade kaupa: rööptüübid koos ("~"), homonüümid eraldi
    Private rühmad As List(Of Lugemine)
    Private erandid As Dictionary(Of String, List(Of String))
    Private erandidReeglitega As New List(Of String)
    Private vormikoodid As Dictionary(Of String, String())
    Private tuletisKoodid As List(Of String)
    Private viimaneSõna As String = String.Empty
    Private viga As String = String.Empty

    Public Sub sea_tuletusega(ByVal väärtus As Short)
        sTuletusega = väärtus
    End Sub

    Public Sub sea_liitsqna(ByVal väärtus As Short)
        sLiitsqna = väärtus
    End Sub

    Public Sub sea_sqnastikuga(ByVal väärtus As Short)
        sSqnastikuga = väärtus
    End Sub

    Public Sub sea_marksqna(ByVal väärtus As Short)
        sMarksqna = väärtus
    End Sub

    Public Sub sea_vxljundvorm(ByVal väärtus As Short)
        sVxljundvorm = väärtus
    End Sub

    Private Function ilmaMärkideta(ByVal sõna As String) As String
        Return sõna.Replace("`", String.Empty).Replace("'", String.Empty)
    End Function

    Private Sub kirjutaPuhvrisse(ByRef puhver As String, ByVal vastus As String)
        vastus &= vbNullChar
        If vastus.Length > puhver.Length Then
            viga = "vastus ei mahu puhvrisse (" & puhver.Length & " märki)"
            vastus = vastus.Substring(0, puhver.Length)
        End If
        puhver = vastus & puhver.Substring(vastus.Length)
    End Sub

    Private Function ühinePikkus(ByVal a As String, ByVal b As String) As Integer
        Dim i As Integer = 0
        While i < a.Length AndAlso i < b.Length AndAlso a(i) = b(i)
            i += 1
        End While
        Return i
    End Function

    Private Sub lisaVormid(ByVal p As Paradigma, ByVal kood As String, ByVal väli As String, ByVal alus As String)
        If väli = "-" Then
            p.Vormid.Add(New String() {kood, String.Empty, "0"})
            Return
        End If
        For Each vorm As String In väli.Split("/"c)
            p.Vormid.Add(New String() {kood, vorm, CStr(ühinePikkus(vorm, alus))})
        Next
    End Sub

    Private Sub lisaLõpud(ByVal p As Paradigma, ByVal eesliide As String, ByVal alus As String, ByVal lõpud As String)
        For Each lõpp As String In lõpud.Split(";"c)
            Dim osad() As String = lõpp.Split("="c)
            p.Vormid.Add(New String() {eesliide & osad(0), alus & osad(1), CStr(alus.Length)})
        Next
    End Sub

    ' andmefaili read ilma tühjade ja ";"-kommentaarideta
    Private Function andmeread(ByVal fail As String, ByVal kodeering As Encoding) As IEnumerable(Of String)
        Return File.ReadAllLines(fail, kodeering).Select(Function(r) r.Trim).Where(Function(r) r.Length > 0 AndAlso Not r.StartsWith(";"))
    End Function

    Private Sub laeAndmed()
        If leksikon IsNot Nothing Then Return
        leksikon = New List(Of Paradigma)
        rühmad = New List(Of Lugemine)
        Dim failitee As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "leksikon.txt")
        For Each rida As String In andmeread(failitee, Encoding.UTF8)
            Dim v() As String = rida.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim p As New Paradigma
            Dim tl() As String = v(1).Split("_"c)
            p.Tüüp = tl(0)
            p.Liik = tl(1)
            If v(0) = "~" Then
                p.Lemma = leksikon(leksikon.Count - 1).Lemma
                rühmad(rühmad.Count - 1).Tüübid &= "~" & v(1)
            Else
                p.Lemma = v(0)
                rühmad.Add(New Lugemine With {.Lemma = p.Lemma, .Tüübid = v(1)})
            End If
            Dim lemma As String = ilmaMärkideta(p.Lemma)
            If p.Tüüp = "41" Then
                p.Vormid.Add(New String() {"ID", lemma, CStr(lemma.Length)})
            ElseIf p.Liik = "V" Then
                Dim tüvi As String = lemma.Substring(0, lemma.Length - 2)
                Dim pr As String = v(4).Split("/"c)(0)
                pr = pr.Substring(0, pr.Length - 1)
                p.TuletusTüvi = tüvi
                lisaVormid(p, "Sup", v(2), tüvi)
                lisaLõpud(p, "Sup", v(2).Split("/"c)(0), "In=s;El=st;Tr=ks")
                p.Vormid.Add(New String() {"SupAb", tüvi & "mata", CStr(tüvi.Length)})
                lisaVormid(p, "Inf", v(3), tüvi)
                p.Vormid.Add(New String() {"Ger", v(3).Substring(0, v(3).Length - 1) & "es", CStr(v(3).Length - 1)})
                lisaLõpud(p, "IndPr", pr, "Sg1=n;Sg2=d")
                lisaVormid(p, "IndPrSg3", v(4), tüvi)
                lisaLõpud(p, "IndPr", pr, "Pl1=me;Pl2=te;Pl3=vad")
                lisaVormid(p, "IndIpfSg3", v(5), tüvi)
                lisaVormid(p, "PtsPtIps", v(6), tüvi)
                lisaVormid(p, "PtsPtPs", v(7), tüvi)
                lisaVormid(p, "IndPrIps", v(8), tüvi)
                lisaVormid(p, "ImpPrPl2", v(9), tüvi)
            Else
                Dim sgG As String = v(3).Split("/"c)(0)
                Dim plG As String = v(6).Split("/"c)(0)
                p.TuletusTüvi = sgG
                lisaVormid(p, "SgN", v(2), lemma)
                lisaVormid(p, "SgG", v(3), lemma)
                lisaVormid(p, "SgP", v(4), lemma)
                lisaVormid(p, "SgAdt", v(5), lemma)
                lisaLõpud(p, "Sg", sgG, käändeLõpud)
                p.Vormid.Add(New String() {"PlN", sgG & "d", CStr(sgG.Length)})
                lisaVormid(p, "PlG", v(6), lemma)
                lisaVormid(p, "PlP", v(7), lemma)
                lisaLõpud(p, "Pl", plG, käändeLõpud)
            End If
            leksikon.Add(p)
        Next

        vormikoodid = New Dictionary(Of String, String())
        tuletisKoodid = New List(Of String)
        Dim osa As String = String.Empty
        For Each rida As String In andmeread("fcodes.ini", Encoding.Default)
            If rida.StartsWith("@") Then
                osa = rida
            ElseIf osa = String.Empty Then
                Dim v() As String = rida.Split(","c)
                vormikoodid(v(0).Trim) = New String() {v(1).Trim, v(0).Trim, v(2).Trim, v(3).Trim}
            ElseIf osa.StartsWith("@tuletised") Then
                tuletisKoodid.Add(rida.Split(","c)(0).Trim)
            End If
        Next

        erandid = New Dictionary(Of String, List(Of String))
        If File.Exists("typedet.exc") Then
            For Each rida As String In andmeread("typedet.exc", Encoding.Default)
                Dim v() As String = System.Text.RegularExpressions.Regex.Split(rida, "\s+")
                ' ainult sõnaga rida (tühi tüüp) ei lisa tüüpe
                If v.Length < 2 Then Continue For
                If Not erandid.ContainsKey(v(0)) Then erandid.Add(v(0), New List(Of String))
                For Each tüübid As String In v(1).Split("|"c)
                    If Not erandid(v(0)).Contains(tüübid) Then erandid(v(0)).Add(tüübid)
                Next
                If v.Length > 2 AndAlso v(2) = ">" AndAlso Not erandidReeglitega.Contains(v(0)) Then
                    erandidReeglitega.Add(v(0))
                End If
            Next
        End If
    End Sub

    ' vormilühend väljundi kujul: 0 sisekood, 1 vormilühend, 2 klaarkood, 3 FS-kood
    Private Function vormikood(ByVal lühend As String, ByVal kuju As Integer) As String
        If vormikoodid.ContainsKey(lühend) AndAlso kuju >= 0 AndAlso kuju <= 3 Then Return vormikoodid(lühend)(kuju)
        Return lühend
    End Function

    Private Function tüveKuju(ByVal vorm As String, ByVal pikkus As Integer) As String
        If pikkus < vorm.Length Then Return vorm.Substring(0, pikkus) & "+" & vorm.Substring(pikkus)
        Return vorm & "+0"
    End Function

    Private Function lemmaLugemid(ByVal sõna As String) As List(Of Lugemine)
        laeAndmed()
        Dim tulemus As New List(Of Lugemine)
        Dim märgitud As String = sõna
        Dim leksikonis As New List(Of Lugemine)
        For Each r As Lugemine In rühmad
            If ilmaMärkideta(r.Lemma) = sõna Then
                leksikonis.Add(r)
                märgitud = r.Lemma
            End If
        Next
        If erandid.ContainsKey(sõna) Then
            For Each tüübid As String In erandid(sõna)
                tulemus.Add(New Lugemine With {.Lemma = märgitud, .Tüübid = tüübid})
            Next
            If Not erandidReeglitega.Contains(sõna) Then Return tulemus
        End If
        tulemus.AddRange(leksikonis)
        Return tulemus
    End Function

    ' analüüsirida "<sõna> =<tüvi>  (<kood>  ><lemma> !<tüüp>_<sõnaliik>"; liitsõnal on ees esiosa ja "+"
    Private Function analüüsiRida(ByVal sõna As String, ByVal esiosa As String, ByVal vorm As String(), ByVal p As Paradigma) As String
        Return sõna & " =" & esiosa & tüveKuju(vorm(1), CInt(vorm(2))) & "  (" & vormikood(vorm(0), sVxljundvorm) _
               & "  >" & esiosa & ilmaMärkideta(p.Lemma) & " !" & p.Tüüp & "_" & p.Liik
    End Function

    Public Sub analyys(ByRef puhver As String, ByVal pikkus As Integer)
        laeAndmed()
        Dim sõna As String = Trim0(puhver)
        viimaneSõna = sõna
        ' sõna ümbert jäävad kirjavahemärgid analüüsist välja
        Dim võti As String = System.Text.RegularExpressions.Regex.Replace(ilmaMärkideta(sõna).ToLower, "^\P{L}+|\P{L}+$", String.Empty)
        Dim read As New List(Of String)
        Dim lisaread As New List(Of String)
        For Each p As Paradigma In leksikon
            For Each vorm As String() In p.Vormid
                If võti.Length > 0 AndAlso vorm(1) = võti Then read.Add(analüüsiRida(sõna, String.Empty, vorm, p))
            Next
        Next
        If sLiitsqna = 1 Then
            For Each esi As Paradigma In leksikon
                Dim esiosa As String = ilmaMärkideta(esi.Lemma)
                If esi.Liik = "V" OrElse Not võti.StartsWith(esiosa) OrElse võti.Length = esiosa.Length Then Continue For
                For Each p As Paradigma In leksikon
                    For Each vorm As String() In p.Vormid
                        If vorm(1).Length = 0 OrElse esiosa & vorm(1) <> võti Then Continue For
                        Dim rida As String = analüüsiRida(sõna, esiosa & "+", vorm, p)
                        If Not lisaread.Contains(rida) Then lisaread.Add(rida)
                    Next
                Next
            Next
        End If
        If sTuletusega = 1 Then
            For Each p As Paradigma In leksikon
                For Each kood As String In tuletisKoodid
                    If p.TuletusTüvi.Length > 0 AndAlso p.TuletusTüvi & kood = võti Then
                        lisaread.Add(sõna & " %" & p.TuletusTüvi & " )" & kood & " <" & ilmaMärkideta(p.Lemma) & " ;" & p.Tüüp & "_" & p.Liik)
                    End If
                Next
            Next
        End If
        If lisaread.Count > 0 Then
            read.Add("# ----------")
            read.AddRange(lisaread)
        End If
        If read.Count = 0 Then read.Add("### " & sõna)
        Dim vastus As String = String.Join(vbCrLf, read.ToArray)
        If vastus.Length > pikkus Then
            viga = "analüüs ei mahu " & pikkus & " märgi sisse"
            vastus = vastus.Substring(0, pikkus)
        End If
        kirjutaPuhvrisse(puhver, vastus)
    End Sub

    ''' <summary>
    ''' Paradigma read "|"-ga eraldatult: tüüp,sõnaliik,variant;kood=vorm,tüve pikkus[~vorm,pikkus];...
    ''' Koodikuju: 0 vormilühend, 1 klaarkood, 2 sisekood. Tagastab vormide arvu.
    ''' </summary>
    Public Function paradigmaString(ByVal sõna As String, ByVal märgitud As Short, ByVal koodiKuju As Short, _
                                    ByRef puhver As String, ByVal suurus As Short, ByVal viis As Short) As Short
        laeAndmed()
        If märgitud = 1 Then sõna = ilmaMärkideta(sõna)
        viimaneSõna = sõna
        Dim kuju As Integer = New Integer() {1, 2, 0}(koodiKuju Mod 3)
        Dim read As New List(Of String)
        Dim vorme As Short = 0
        Dim variandid As New Dictionary(Of String, Integer)
        For Each p As Paradigma In leksikon
            If ilmaMärkideta(p.Lemma) <> sõna Then Continue For
            Dim tüüp As String = CStr(CInt(p.Tüüp))
            variandid(tüüp) = If(variandid.ContainsKey(tüüp), variandid(tüüp), 0) + 1
            Dim rida As New StringBuilder(tüüp & "," & p.Liik & "," & variandid(tüüp))
            Dim eelmine As String = String.Empty
            For Each vorm As String() In p.Vormid
                If vorm(0) = eelmine Then
                    rida.Append("~")
                Else
                    rida.Append(";" & vormikood(vorm(0), kuju) & "=")
                    eelmine = vorm(0)
                End If
                If vorm(1).Length > 0 Then
                    rida.Append(vorm(1) & "," & vorm(2))
                    vorme += 1S
                End If
            Next
            read.Add(rida.ToString)
        Next
        kirjutaPuhvrisse(puhver, String.Join("|", read.ToArray))
        Return vorme
    End Function

    Public Function leiaTyybid(ByVal sõna As String, ByRef tüübid As String, ByVal märgitud As Short) As Short
        If märgitud = 1 Then sõna = ilmaMärkideta(sõna)
        viimaneSõna = sõna
        Dim lugemid As List(Of Lugemine) = lemmaLugemid(sõna)
        tüübid = "#"
        If lugemid.Count = 0 Then Return 0
        tüübid = String.Join("|", lugemid.ConvertAll(Function(l) l.Tüübid).ToArray)
        Return CShort(lugemid.Count)
    End Function

    Public Sub stress(ByRef puhver As String)
        Dim sõna As String = ilmaMärkideta(Trim0(puhver))
        viimaneSõna = sõna
        Dim lugemid As List(Of Lugemine) = lemmaLugemid(sõna)
        kirjutaPuhvrisse(puhver, String.Join("|", lugemid.ConvertAll(Function(l) l.Lemma & " " & l.Tüübid).ToArray))
    End Sub

    Public Sub stress_with_rule(ByRef puhver As String)
        stress(puhver)
    End Sub

    ''' <summary>
    ''' Silbitus reegliga: täishäälikule eelnev kaashäälik alustab uut silpi.
    ''' </summary>
    Public Function silbitus(ByVal sõna As String, ByRef puhver As String) As Integer
        Const täishäälikud As String = "aeiouõäöüy"
        viimaneSõna = sõna
        Dim lugemid As New List(Of String)
        For Each osa As String In sõna.Split("|"c)
            If osa.Length = 0 Then Continue For
            Dim tähed As String = ilmaMärkideta(osa).ToLower
            Dim silbid As New StringBuilder
            Dim silpe As Integer = 1
            Dim silbisTäishäälik As Boolean = False
            Dim t As Integer = 0
            For Each märk As Char In osa
                If märk = "`"c Or märk = "'"c Then
                    silbid.Append(märk)
                    Continue For
                End If
                Dim täht As Char = tähed(t)
                Dim järgmine As Char = If(t + 1 < tähed.Length, tähed(t + 1), " "c)
                If silbisTäishäälik AndAlso täishäälikud.IndexOf(täht) < 0 AndAlso täishäälikud.IndexOf(järgmine) > -1 Then
                    silbid.Append("-")
                    silpe += 1
                    silbisTäishäälik = False
                End If
                If täishäälikud.IndexOf(täht) > -1 Then silbisTäishäälik = True
                silbid.Append(märk)
                t += 1
            Next
            lugemid.Add(silbid.ToString & ";" & silpe & ";" & tähed.Length)
        Next
        kirjutaPuhvrisse(puhver, String.Join("|", lugemid.ToArray))
        Return lugemid.Count
    End Function

    Public Sub getExceptionData(ByRef puhver As String)
        kirjutaPuhvrisse(puhver, viimaneSõna & "; " & viga)
    End Sub

    Public Sub ana_reset()
        viimaneSõna = String.Empty
        viga = String.Empty
    End Sub

End Module
