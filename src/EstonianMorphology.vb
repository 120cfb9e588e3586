Imports System.Text

''' <summary>
''' Programmi ühised andmed ja abifunktsioonid. Morfoloogiamootori kutsed on samas moodulis
''' (Partial Module) eraldi failis.
''' </summary>
Module EstonianMorphology

    ' fcodes.ini sõnaliigid ja vormikoodid, täidetakse frmMain_Load'is
    Public slSõnaliigid As SortedList
    Public slKäänded As SortedList
    ' False, kui teisendus käib käsurealt ilma aknata
    Public liides As Boolean = True
    Public programDir As String
    ' 0 sisekood, 1 vormilühend, 2 klaarkood, 3 FS-kood
    Public vkKujuIndex As Short = 1
    ' viimane neist märkidest lõpetab liitsõna või fraasi alguse (märksõna analüüs)
    Public lsPiirid As Char() = {"+"c, "-"c, "¤"c, " "c}
    ' sisendist eemaldatakse kõik peale tähtede, välte- ja rõhumärkide (` ja ') ning "|"
    Public mitteTähedPtrn As String = "[^\p{L}`'|]"
    ' lemmade nimekirja ja menüü siltide eraldaja
    Public Const MarkerStart As String = ChrW(&H1D)
    ' My.Settings.lastData väljade eraldaja, peab XML-is lubatud olema
    Public Const MarkerEnd As String = "¦"
    ' skeemi dokumentatsiooni xml:lang
    Public appLang As String = "et"

    Private Const eestiTähed As String = "abcdefghijklmnopqrsšzžtuvwõäöüxy"

    ''' <summary>
    ''' Puhvri tekst kuni esimese NUL-märgini.
    ''' </summary>
    Public Function Trim0(ByVal puhver As String) As String
        If puhver Is Nothing Then Return String.Empty
        Dim nul As Integer = puhver.IndexOf(vbNullChar)
        If nul < 0 Then Return puhver
        Return puhver.Substring(0, nul)
    End Function

    ''' <summary>
    ''' Märksõnade võrdlemise võti: välte- ja rõhumärgid eemaldatakse, eesti tähestikku
    ''' mittekuuluvad tähed asendatakse põhitähega (é -> e), suur- ja väiketähed jäävad.
    ''' </summary>
    Public Function StripAndFoldDiacritics(ByVal sõna As String) As String
        Dim tulemus As New StringBuilder
        For Each täht As Char In sõna
            If täht = "`"c Or täht = "'"c Then Continue For
            If Char.IsLetter(täht) AndAlso eestiTähed.IndexOf(Char.ToLower(täht)) < 0 Then
                täht = täht.ToString.Normalize(NormalizationForm.FormD)(0)
            End If
            tulemus.Append(täht)
        Next
        Return tulemus.ToString
    End Function

End Module
