' Builds the form's type-detection and startup logic on top of the stress and type-lookup
' routines. At load it restores settings and reads fcodes.ini into two sorted lists: word-class
' letters to names in slSõnaliigid, and case or derivation codes in slKäänded. The type button
' splits the input on "|" and asks leiaTyybid for each token's types. It writes them as text and
' as list rows, whose word-class column comes from slSõnaliigid, so Load must run before the
' button. With two command-line arguments it converts a file and closes instead.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' sõnede tavapäraseks stressimiseks
    Private Function getValtegaSqna(ByVal sqna As String) As String
        ' stress works in place on a fixed-length buffer padded with Chr(0); the Mid statement
        ' overwrites the start without changing its length, so input longer than the buffer is cut
        ' off.
        Dim workStr As String = New String(Chr(0), 255)

        Mid(workStr, 1) = sqna
        stress(workStr)

        getValtegaSqna = Trim0(workStr)
        ' If stressing left nothing, the unstressed input is returned rather than an empty string.
        If getValtegaSqna.Length = 0 Then
            getValtegaSqna = sqna
        End If
    End Function


    ' erinevate meetodite testimise ala
    Private Function väldeWithRule(ByVal sqna As String) As String
        ' Same pattern as getValtegaSqna, but with a larger buffer and stress_with_rule.
        Dim workStr As String = New String(Chr(0), 512)

        Mid(workStr, 1) = sqna
        stress_with_rule(workStr)

        väldeWithRule = Trim0(workStr)
        If väldeWithRule.Length = 0 Then
            väldeWithRule = sqna
        End If
    End Function


    Private Sub btnTyybid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTyybid.Click
        Dim lvi As ListViewItem

        Dim sqna As String
        Dim pTokened As String
        Dim rxStr As String

        Dim tüübid As String ' löödud tüübid
        Dim tyybid() As String
        Dim tüüp As String
        Dim parts() As String
        Dim muuttüübid As String
        Dim tyybiline As String
        Dim näideLemmad() As String
        Dim leitud As Short

        sqna = txtSqnaOld.Text.Trim
        If sqna.Length = 0 Then Exit Sub


        slWorking.Text = String.Empty
        ' Characters matching mitteTähedPtrn are removed before the text is split on "|" into
        ' tokens.
        pTokened = Regex.Replace(sqna, mitteTähedPtrn, String.Empty)

        ' muutuja pTokened võib sisaldada ka lihtsustatud ses. sonastikusse (ses.sl) mitteminevaid tokeneid.

        ' eraldame tokenid | peale:
        Dim cnt As Integer = 0
        Dim tokenCount As Integer = 0 ' mitu tükki sel. leiti
        Dim tyybiLipp As Short = 0

        Me.lvTulemus.Clear()
        Me.lvTulemus.Columns.Add("Nr")
        Me.lvTulemus.Columns.Add("Lemma")
        Me.lvTulemus.Columns.Add("Muuttüüp")
        Me.lvTulemus.Columns.Add("Sõnaliik")

        rxStr = sqna

        Dim delimi As Char = "|"c
        tyybid = Split(pTokened, delimi)

        For Each sqna1 As String In tyybid
            tüübid = String.Empty ' siin tuleb stringi lähtestada, see on peamine probleem!
            ' leitud is how many types were found for this token and is summed into the status-bar
            ' count.
            leitud = leiaTyybid(sqna1, tüübid, tyybiLipp)
            tokenCount += leitud

            tyybiline = Trim0(tüübid).Trim
            rxStr += vbCrLf + sqna1 + " " + tyybiline

            ' bugfix: kunagi esinesid dubleeritud näited, kui üks sõna oli tuvastatud mitu lemmat. 
            For Each setup As String In tyybiline.Split(delimi)
                setup = setup.Trim
                parts = setup.Split(parTüübiEraldajad)
                muuttüübid = String.Empty
                tüüp = String.Empty


                For Each tyyb As String In parts
                    ' A part has the form type_class; the text before "_" is the inflection type
                    ' and the text after it is the word-class letter.
                    näideLemmad = tyyb.Split("_"c)
                    ' Types after the first are joined with "~" if the variant contains "~", else
                    ' with "?", else with no separator. If parTüübiEraldajad splits "17_S~19_S"
                    ' into "17_S" and "19_S", the result is "17~19" with class "S".
                    If muuttüübid.Length > 0 Then
                        If setup.IndexOf("~") > -1 Then
                            muuttüübid += "~"
                        ElseIf setup.IndexOf("?") > -1 Then
                            muuttüübid += "?"
                        End If
                    End If
                    muuttüübid += näideLemmad(0)
                    If näideLemmad.GetUpperBound(0) > 0 Then
                        ' Each class letter is added only once per variant, so "S" stays "S"
                        ' rather than "SS".
                        If Not tüüp.Contains(näideLemmad(1)) Then
                            tüüp += näideLemmad(1)
                        End If
                    End If
                Next

                cnt += 1 ' nr

                lvi = New ListViewItem(CStr(cnt))
                lvi.SubItems.Add(sqna1)
                lvi.SubItems.Add(muuttüübid) ' muuttüübid

                tüüp = getSõnaLiik(tüüp)
                lvi.SubItems.Add(tüüp)

                Me.lvTulemus.Items.Add(lvi)
            Next
        Next

        txtTulemus.Text = rxStr + vbCrLf
        Me.lvTulemus.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        slWorking.Text = "Tüübituvastus: """ & sqna & """: " & CStr(tokenCount) & " tüüp(i)."

    End Sub
    ''' <summary>
    ''' Returns the letters followed by their names, e.g. "SA" becomes "SA: name of S, name of A". A
    ''' letter missing from slSõnaliigid shows "?", and empty input gives just ": ".
    ''' </summary>
    Private Function getSõnaLiik(ByVal sl As String) As String
        getSõnaLiik = sl + ": "
        For sna As Integer = 0 To sl.Length - 1
            If sna > 0 Then getSõnaLiik &= ", "
            If slSõnaliigid.Contains(sl(sna).ToString) Then
                getSõnaLiik &= slSõnaliigid(sl(sna).ToString)
            Else
                getSõnaLiik &= "?"
            End If
        Next
    End Function


    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As _
                    System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Stores what getMyData restored at load.
        saveMyData()
    End Sub


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim assemblyTitle As String
        Dim sqnaParts() As String
        'sisselugemis vars.
        Dim valt As Boolean
        Dim tuletus As Boolean

        Dim sr As StreamReader
        Dim buff As String
        Dim bufferStr() As String
        Dim prefix As String

        Dim väljad() As String

        Dim inputFile As String
        Dim outputFile As String

        If My.Application.Info.Title <> "" Then
            assemblyTitle = My.Application.Info.Title
        Else
            assemblyTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = assemblyTitle & " (ver " & CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & ")"

        '''' Seadistuste laadimine
        ctlOnFront = CStr(My.Settings("ctlOnFront"))
        Dim frontCtl As Control = Me.Controls(ctlOnFront)
        If frontCtl IsNot Nothing Then frontCtl.BringToFront()

        ' The button names the view it will switch to, so it reads "Tabelina" while the text box
        ' is in front.
        If String.IsNullOrEmpty(ctlOnFront) Or (ctlOnFront = "txtTulemus") Then
            btnBringToFront.Text = "Tabelina"
        ElseIf ctlOnFront = "lvTulemus" Then
            btnBringToFront.Text = "Tekstina"
        End If

        getMyData()

        ' CShort(True) is -1 in Visual Basic; Math.Abs turns a checked box into 1 and an unchecked
        ' one into 0.
        sea_tuletusega(Math.Abs(CShort(chkTuletusega.Checked)))
        sea_liitsqna(Math.Abs(CShort(chkLiitsqnaga.Checked)))
        sea_sqnastikuga(Math.Abs(CShort(chkSqnastikuga.Checked)))
        sea_vxljundvorm(vkKujuIndex)
        programDir = Directory.GetCurrentDirectory

        ' sõnaliigid ja käänded sõnastikku:
        slKäänded = New SortedList
        slSõnaliigid = New SortedList
        valt = False : tuletus = False


        ' The path is relative, so fcodes.ini is looked up in the current directory and read with
        ' the system's default code page.
        sr = New StreamReader("fcodes.ini", Encoding.Default)
        While Not sr.EndOfStream
            buff = sr.ReadLine.Trim
            If buff.Length > 0 Then
                ' A "@sõnaliigid" or "@tuletised" header switches the section for all following
                ' lines. Lines before either header are read as five-field rows.
                If buff.StartsWith("@sõnaliigid") Then
                    tuletus = False
                    valt = True
                ElseIf buff.StartsWith("@tuletised") Then
                    valt = False
                    tuletus = True
                End If
                If valt Then
                    ' Lines starting with ";" or "@" are skipped. SortedList.Add throws on a key
                    ' that is already present, so a duplicate first field stops the load.
                    If Not (buff.StartsWith(";") Or buff.StartsWith("@")) Then
                        väljad = buff.Split(","c)
                        slSõnaliigid.Add(väljad(0).Trim, väljad(2).Trim)
                    End If
                ElseIf tuletus Then
                    If Not (buff.StartsWith(";") Or buff.StartsWith("@")) Then
                        väljad = buff.Split(","c)
                        slKäänded.Add(väljad(0).Trim, väljad(2).Trim)
                    End If
                Else
                    If Not (buff.StartsWith(";") Or buff.StartsWith("@")) Then
                        bufferStr = buff.Split(","c)
                        ' The first field maps to the fifth. Fields two to four are extra keys for
                        ' the same value, each added only if not yet present.
                        slKäänded.Add(bufferStr(0).Trim, bufferStr(4).Trim)
                        prefix = bufferStr(1).Trim
                        If Not slKäänded.ContainsKey(prefix) Then slKäänded.Add(prefix, bufferStr(4).Trim)
                        prefix = bufferStr(2).Trim
                        If Not slKäänded.ContainsKey(prefix) Then slKäänded.Add(prefix, bufferStr(4).Trim)
                        prefix = bufferStr(3).Trim
                        If Not slKäänded.ContainsKey(prefix) Then slKäänded.Add(prefix, bufferStr(4).Trim)


                    End If
                End If
            End If
        End While
        sr.Close()
        ' Ensures class letter X always resolves to a name in getSõnaLiik.
        If Not slSõnaliigid.Contains("X") Then
            slSõnaliigid.Add("X", "tundmatu")
        End If

        sqnaParts = Environment.GetCommandLineArgs  ' käsurealt
        ' Index 0 holds the program path, so a length of 3 means exactly an input file and an
        ' output file.
        If sqnaParts.Length = 3 Then ' (0)=belviTor
            inputFile = sqnaParts(1)
            If File.Exists(inputFile) Then
                liides = False
                outputFile = sqnaParts(2)
                ' 65001 is the UTF-8 code page. liides is False while this batch conversion runs,
                ' and the form closes afterwards.
                saveToOutText(inputFile, outputFile, 65001)
                Me.Close()
            End If
        End If

        ' The extra menu item is shown only on this one machine name.
        If Environment.MachineName = "WORKSTATION-01" Then
            ToolStripMenuItem1.Visible = True
        End If
        liides = True
    End Sub


End Class ' frmMain
