''' <summary>
''' Exercises the frmErandid list editor, its effect on type detection, and index renewal in a
''' separately launched program. The constructor copies fcodes.ini and typedet.exc into a fresh
''' folder from Ui.Kaust and makes that folder the working directory. Dispose returns to the folder
''' saved in algne. The scenario subs run on Ui's form thread inside a new AppDomain through
''' Ui.UuesDomeenis. They publish strings through Ui.Tulemus, and the Fact methods assert on them.
''' Scenarios that edit typedet.exc read the rebuilt list back in a second, fresh domain, which
''' starts the program anew on the saved file.
''' </summary>
Public Class ErandidTests
    Implements IDisposable

    ''' <summary>
    ''' Captured before the constructor changes directory, so Dispose can return to it.
    ''' </summary>
    Private ReadOnly algne As String = Directory.GetCurrentDirectory()
    Private ReadOnly kaust As String = Ui.Kaust()

    ' Erandifail on töökaustas: iga test töötab koopiaga.
    Public Sub New()
        ' The sources are relative to the original working directory, so copying must happen
        ' before SetCurrentDirectory; the target folder is new and empty, so File.Copy without
        ' overwrite never meets an existing file.
        For Each fail As String In New String() {"fcodes.ini", "typedet.exc"}
            File.Copy(fail, Path.Combine(kaust, fail))
        Next
        ' From here on, every relative "typedet.exc" in the tests and in the program refers to
        ' this copy.
        Directory.SetCurrentDirectory(kaust)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(algne)
    End Sub

    Private Shared Function read(ByVal lv As ListView) As String
        ' Item text, a space, then subitems 1 and 2 glued together, items joined by commas; a row
        ' with type "23_S" and third column "+" gives "raud 23_S+", and an empty third column
        ' gives "tühi ". Every item needs at least three subitems.
        Return String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text & i.SubItems(2).Text))
    End Function

    ' Menüüpunkt on programmis peidetud ja keelatud; test teeb selle kasutatavaks.
    Private Shared Function erandid(ByVal tegevus As Action(Of belviTor.frmErandid)) As String
        Dim f = Ui.Peaaken()
        f.tsmiErandid.Visible = True
        f.tsmiErandid.Enabled = True
        ' The responder is queued before the click because PerformClick blocks while the modal
        ' editor is open, and Ui's timer must answer it from inside that loop.
        Ui.Vasta(Ui.Dialoog(Of belviTor.frmErandid)(tegevus))
        Try
            ' Per Ui.UuesDomeenis, a restart in the separate domain surfaces as
            ' NotSupportedException, so "taaskäivitus" means the editor asked for a restart and
            ' "ei" means it closed without one.
            f.tsmiErandid.PerformClick()
        Catch ex As NotSupportedException
            Return "taaskäivitus"
        End Try
        Return "ei"
    End Function

    Private Shared Sub toimeta()
        Ui.Run(Sub()
                   Dim r As New List(Of String)
                   ' The inner adds fill r(0)..r(4) while the editor is open; erandid's own return
                   ' value is added last, as r(5).
                   r.Add(erandid(Sub(e)
                                     r.Add(read(e.lvErandid))
                                     ' Raises ColumnClick on the type column through reflection:
                                     ' the first click yields ascending types (02, 23, 41), the
                                     ' second reverses them, as r(1) and r(2) show.
                                     Ui.Tõsta(e.lvErandid, "ColumnClick", New ColumnClickEventArgs(1))
                                     r.Add(read(e.lvErandid))
                                     Ui.Tõsta(e.lvErandid, "ColumnClick", New ColumnClickEventArgs(1))
                                     r.Add(read(e.lvErandid))

                                     Dim tühiJäiLahti, viganeJäiLahti As Boolean
                                     ' Checks validation: OK with an empty word must leave
                                     ' KeywordDialog open, and " uus " is stored trimmed as "uus".
                                     ' In frmDlgParanda, "02 A" is rejected, while "02_A" with
                                     ' chkReeglid on shows as "02_A+".
                                     Ui.Vasta(Ui.Dialoog(Of belviTor.KeywordDialog)(Sub(k)
                                                                                        k.OK_Button.PerformClick()
                                                                                        tühiJäiLahti = k.Visible
                                                                                        k.tbSqna.Text = " uus "
                                                                                        k.OK_Button.PerformClick()
                                                                                    End Sub),
                                              Ui.Dialoog(Of belviTor.frmDlgParanda)(Sub(p)
                                                                                        p.OK_Button.PerformClick()
                                                                                        p.tbTyypSqnaliik.Text = "02 A"
                                                                                        p.OK_Button.PerformClick()
                                                                                        viganeJäiLahti = p.Visible
                                                                                        p.tbTyypSqnaliik.Text = "02_A"
                                                                                        p.chkReeglid.Checked = True
                                                                                        p.OK_Button.PerformClick()
                                                                                    End Sub))
                                     ' btnAdd opens KeywordDialog and then frmDlgParanda, so the
                                     ' two responders were queued in that order.
                                     e.btnAdd.PerformClick()
                                     r.Add(tühiJäiLahti & " " & viganeJäiLahti)

                                     ' "ahoi" already exists; r(4) shows a single "ahoi 41_I~41_D"
                                     ' row, so adding a known word replaces its type rather than
                                     ' adding a duplicate.
                                     Ui.Vasta(Ui.Dialoog(Of belviTor.KeywordDialog)(Sub(k)
                                                                                        k.tbSqna.Text = "ahoi"
                                                                                        k.OK_Button.PerformClick()
                                                                                    End Sub),
                                              Ui.Dialoog(Of belviTor.frmDlgParanda)(Sub(p)
                                                                                        p.tbTyypSqnaliik.Text = "41_I~41_D"
                                                                                        p.OK_Button.PerformClick()
                                                                                    End Sub))
                                     e.btnAdd.PerformClick()

                                     ' Editing raud with chkReeglid cleared drops the "+" marker,
                                     ' giving "raud 23_S".
                                     e.lvErandid.FindItemWithText("raud").Selected = True
                                     Ui.Vasta(Ui.Dialoog(Of belviTor.frmDlgParanda)(Sub(p)
                                                                                        p.chkReeglid.Checked = False
                                                                                        p.OK_Button.PerformClick()
                                                                                    End Sub))
                                     e.btnParanda.PerformClick()
                                     e.lvErandid.FindItemWithText("ilus").Selected = True
                                     Ui.Vasta(Ui.Dialoog(Of belviTor.frmDlgParanda)(Sub(p)
                                                                                        p.tbTyypSqnaliik.Text = "02_A"
                                                                                        p.OK_Button.PerformClick()
                                                                                    End Sub))
                                     ' A DoubleClick on the list opens frmDlgParanda for the
                                     ' selected ilus, and "02_A" replaces "02_A|03_A".
                                     Ui.Tõsta(e.lvErandid, "DoubleClick", EventArgs.Empty)
                                     r.Add(read(e.lvErandid))
                                     ' Saving writes typedet.exc and triggers the restart; the "+"
                                     ' in the list is written as " >" in the file, e.g. "uus
                                     ' 02_A+" becomes "uus 02_A >".
                                     e.btnSave.PerformClick()
                                 End Sub))
                   Ui.Tulemus(r.ToArray)
               End Sub)
    End Sub

    ''' <summary>
    ''' Runs in a fresh domain after the save, so type detection starts anew from the rewritten
    ''' typedet.exc.
    ''' </summary>
    Private Shared Sub tüübituvastus()
        Ui.Run(Sub()
                   Dim f = Ui.Peaaken()
                   f.txtSqnaOld.Text = "uus|raud"
                   f.btnTyybid.PerformClick()
                   Ui.Tulemus(MainWindowTests.Rida(f.lvTulemus, 0), MainWindowTests.Rida(f.lvTulemus, 1))
               End Sub)
    End Sub

    <Fact>
    Public Sub Toimetaja_LisabParandabSorteeribJaSalvestabTaaskäivitusega()
        Dim r As String() = Ui.UuesDomeenis(AddressOf toimeta)
        Assert.Equal("ahoi 41_I,ilus 02_A|03_A,raud 23_S+", r(0))
        Assert.Equal("ilus 02_A|03_A,raud 23_S+,ahoi 41_I", r(1))
        Assert.Equal("ahoi 41_I,raud 23_S+,ilus 02_A|03_A", r(2))
        Assert.Equal("True True", r(3))
        Assert.Equal("ahoi 41_I~41_D,raud 23_S,ilus 02_A,uus 02_A+", r(4))
        Assert.Equal("taaskäivitus", r(5))
        ' The saved lines come out in alphabetical word order, independent of the on-screen sort.
        Assert.Equal(New String() {"ahoi 41_I~41_D", "ilus 02_A", "raud 23_S", "uus 02_A >"}, File.ReadAllLines("typedet.exc"))

        r = Ui.UuesDomeenis(AddressOf tüübituvastus)
        Assert.Equal("1|uus|02|A: omadussõna", r(0))
        Assert.Equal("2|raud|23|S: nimisõna", r(1))
    End Sub

    ''' <summary>
    ''' Deletes the first row (ahoi in the file's order) and quits without saving.
    ''' </summary>
    Private Shared Sub loobu()
        Ui.Run(Sub()
                   Dim r As New List(Of String)
                   r.Add(erandid(Sub(e)
                                     e.lvErandid.Items(0).Selected = True
                                     e.btnDelete.PerformClick()
                                     r.Add(read(e.lvErandid))
                                     e.btnQuit.PerformClick()
                                 End Sub))
                   Ui.Tulemus(r.ToArray)
               End Sub)
    End Sub

    <Fact>
    Public Sub Välju_JätabFailiSamaks()
        ' Ainult sõnaga rida annab tühja tüübiga erandi.
        File.AppendAllText("typedet.exc", "tühi" & vbCrLf)
        ' Read after the append, so the comparison covers the extra line too.
        Dim enne As String = File.ReadAllText("typedet.exc")
        Dim r As String() = Ui.UuesDomeenis(AddressOf loobu)
        ' ahoi is gone from the list; "ei" shows that quitting caused no restart.
        Assert.Equal(New String() {"ilus 02_A|03_A,raud 23_S+,tühi ", "ei"}, r)
        Assert.Equal(enne, File.ReadAllText("typedet.exc"))
    End Sub

    Private Shared Function xdotool(ByVal argumendid As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", argumendid) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Standard output is read to the end before WaitForExit, so a full pipe cannot stall
            ' the child.
            Dim väljund As String = p.StandardOutput.ReadToEnd.Trim
            p.WaitForExit()
            Return väljund
        End Using
    End Function

    ''' <summary>
    ''' Launches the real program under mono, drives its menu with xdotool mouse clicks, and expects
    ''' the dummy index files to be deleted, the program to exit and a new belviTor.exe process to
    ''' appear.
    ''' </summary>
    <Fact>
    Public Sub UuendaIndeksid_KustutabIndeksidJaTaaskäivitab()
        Dim programmiKaust As String = AppDomain.CurrentDomain.BaseDirectory
        Dim indeksid As String() = {Path.Combine(programmiKaust, "proov.ndx"), Path.Combine(programmiKaust, "proov.srt")}
        For Each fail As String In indeksid
            File.WriteAllText(fail, "x")
        Next
        ' Lets mono find belviTor.exe by its relative name; Dispose restores the folder.
        Directory.SetCurrentDirectory(programmiKaust)
        ' Windows already titled belviTor are recorded, so the poll below picks only the newly
        ' opened one.
        Dim olemas As String() = xdotool("search --onlyvisible --name ^belviTor").Split(CChar(vbLf))
        Using p As Process = Process.Start(New ProcessStartInfo("mono", "belviTor.exe") With {.UseShellExecute = False})
            Try
                Dim aken As String = Nothing
                ' Polls up to 100 times, 200 ms apart (about 20 s); if nothing appears, aken stays
                ' Nothing.
                For katse As Integer = 1 To 100
                    aken = xdotool("search --onlyvisible --name ^belviTor").Split(CChar(vbLf)).FirstOrDefault(Function(w) w <> "" AndAlso Not olemas.Contains(w))
                    If aken IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(200)
                Next
                Threading.Thread.Sleep(1000)
                ' Tööriistad, siis Uuenda indeksid
                xdotool("mousemove --window " & aken & " 98 15 click 1")
                Threading.Thread.Sleep(1000)
                xdotool("mousemove --window " & aken & " 153 40 click 1")
                Assert.True(p.WaitForExit(20000))
                Assert.False(indeksid.Any(Function(fail) File.Exists(fail)))
                ' Finds the restarted instance by reading /proc/<pid>/cmdline, which exists only
                ' on Linux; the File.Exists check skips processes that ended meanwhile.
                Dim uus As Process = Process.GetProcesses().FirstOrDefault(Function(q) q.Id <> p.Id AndAlso File.Exists("/proc/" & q.Id & "/cmdline") AndAlso File.ReadAllText("/proc/" & q.Id & "/cmdline").Contains("belviTor.exe"))
                Assert.NotNull(uus)
            Finally
                ' pkill -f matches the full command line, so any started instance is killed even
                ' when an assertion fails.
                Process.Start("pkill", "-f belviTor.exe").WaitForExit()
            End Try
        End Using
    End Sub

End Class
