Imports System.Reflection
Imports System.Threading
Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Kõik vormid elavad ühel lõimel. Modaalsetele akendele (MsgBox, failidialoog, programmi
''' dialoogid) vastab taimer järjekorras antud vastajatega, nagu kasutaja.
''' </summary>
Public Module Ui
    ''' <summary>
    ''' Work items run one at a time, in order, on lõim; Run waits for its own item to finish.
    ''' </summary>
    Private ReadOnly töö As New BlockingCollection(Of Action)
    ''' <summary>
    ''' Created once on first use; STA is required for Windows Forms, and a background thread does
    ''' not keep the test host alive.
    ''' </summary>
    Private lõim As Thread
    Private taimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Queue of responders, answered first in, first out; each returns True only when the offered
    ''' form is the one it handles.
    ''' </summary>
    Private ReadOnly vastajad As New List(Of Func(Of Form, Boolean))
    ''' <summary>
    ''' Modal forms that already have a responder, so later ticks do not answer the same open dialog
    ''' again.
    ''' </summary>
    Private ReadOnly käsitletud As New List(Of Form)
    Public ReadOnly Teated As New List(Of String)

    Public Sub Run(ByVal tegevus As Action)
        If lõim Is Nothing Then
            lõim = New Thread(Sub()
                                  For Each t As Action In töö.GetConsumingEnumerable()
                                      t()
                                  Next
                              End Sub)
            lõim.IsBackground = True
            lõim.SetApartmentState(ApartmentState.STA)
            lõim.Start()
        End If
        ' The exception is captured on the form thread and rethrown on the caller with its
        ' original stack, so assertion failures inside tegevus fail the test.
        Dim viga As ExceptionDispatchInfo = Nothing
        Dim valmis As New ManualResetEventSlim
        töö.Add(Sub()
                    Try
                        vastajad.Clear()
                        Teated.Clear()
                        tegevus()
                    Catch ex As Exception
                        viga = ExceptionDispatchInfo.Capture(ex)
                    Finally
                        ' A copy is iterated because closing a form changes OpenForms; forms are
                        ' closed even after a failure, so the next Run starts with none.
                        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                            f.Close()
                        Next
                        valmis.Set()
                    End Try
                End Sub)
        valmis.Wait()
        If viga IsNot Nothing Then viga.Throw()
    End Sub

    ''' <summary>
    ''' Programmi peaaken nagu programm selle loob (vaikeeksemplar), näidatud.
    ''' </summary>
    Public Function Peaaken(Optional ByVal seadedAlles As Boolean = False) As belviTor.frmMain
        If Not seadedAlles Then
            ' Clearing these stops remembered input and the remembered front control from leaking
            ' between tests.
            Global.belviTor.My.Settings.lastData = String.Empty
            Global.belviTor.My.Settings.ctlOnFront = String.Empty
        End If
        ' The My.Forms default instance returns the same object until it is disposed, just as the
        ' program itself uses it.
        Dim f As belviTor.frmMain = Global.belviTor.My.MyProject.Forms.frmMain
        f.Show()
        ' Lets the messages from Show, such as Load handlers, run before the test starts clicking.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Must be called on the form thread before the action that opens the modal window, since that
    ''' action blocks until the window closes.
    ''' </summary>
    Public Sub Vasta(ByVal ParamArray vastused() As Func(Of Form, Boolean))
        For Each v In vastused
            vastajad.Add(v)
        Next
        If taimer Is Nothing Then
            ' A Windows Forms timer ticks on the form thread, including inside a modal dialog's
            ' message loop, which is where the responders run.
            taimer = New System.Windows.Forms.Timer With {.Interval = 20}
            AddHandler taimer.Tick, AddressOf tiksub
        End If
        taimer.Start()
    End Sub

    Public ReadOnly Property Vastamata As Integer
        Get
            Return vastajad.Count
        End Get
    End Property

    ''' <summary>
    ''' Each tick offers the oldest responder to each visible, not yet answered modal form in turn;
    ''' one that declines is put back at the front and unmarked, so the order of queued responses is
    ''' kept.
    ''' </summary>
    Private Sub tiksub(ByVal sender As Object, ByVal e As EventArgs)
        If vastajad.Count = 0 Then Return
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If f.Visible AndAlso f.Modal AndAlso Not käsitletud.Contains(f) Then
                ' Vastaja võetakse järjekorrast enne, kui ta tegutseb, sest tema avatud
                ' modaalsetele akendele vastavad järgmised.
                Dim v As Func(Of Form, Boolean) = vastajad(0)
                vastajad.RemoveAt(0)
                käsitletud.Add(f)
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then käsitletud.Remove(f)
                ' Taimer ei tiksu omaenda Tick'i sees, seega pesastatud akendele vastab uus taimer.
                Dim sisemine As New System.Windows.Forms.Timer With {.Interval = 20}
                AddHandler sisemine.Tick, AddressOf tiksub
                sisemine.Start()
                ' The action may click buttons that open further modal windows; the nested timer
                ' answers those while this call is still running.
                Dim vastas As Boolean = v(f)
                sisemine.Dispose()
                ' At most one form is answered per tick.
                If vastas Then Return
                käsitletud.Remove(f)
                vastajad.Insert(0, v)
            End If
        Next
    End Sub

    ''' <summary>Mono vormi või vormi enda privaatne väli.</summary>
    Public Function Väli(ByVal o As Object, ByVal tüüp As Type, ByVal nimi As String) As Object
        ' The field is looked up on the given declaring type, because private fields of base
        ' classes are not found through a derived type. A missing field makes GetField return
        ' Nothing and the call throw.
        Return tüüp.GetField(nimi, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function

    ''' <summary>Kirjutab failidialoogi faili nime (olemasoleva üle kirjutades), valib tüübi ja vajutab Ava/Salvesta; Nothing loobub.</summary>
    Public Function Fail(ByVal dialoog As FileDialog, ByVal failitee As String, Optional ByVal tüüp As Integer = 0) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Recognises its dialog through the private "form" field of CommonDialog,
                   ' compared by identity with the offered form.
                   If Väli(dialoog, GetType(CommonDialog), "form") IsNot f Then Return False
                   If failitee Is Nothing Then
                       CType(Väli(dialoog, GetType(FileDialog), "cancelButton"), Button).PerformClick()
                       Return True
                   End If
                   ' tüüp is 1-based; 0 leaves the file type unchanged.
                   If tüüp > 0 Then CType(Väli(dialoog, GetType(FileDialog), "fileTypeComboBox"), ComboBox).SelectedIndex = tüüp - 1
                   ' With an existing file, the overwrite prompt is switched off, so no
                   ' confirmation box appears without a responder to answer it.
                   If TypeOf dialoog Is SaveFileDialog Then CType(dialoog, SaveFileDialog).OverwritePrompt = Not File.Exists(failitee)
                   CType(Väli(dialoog, GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = failitee
                   CType(Väli(dialoog, GetType(FileDialog), "openSaveButton"), Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Jätab MsgBoxi teksti meelde ja vastab.</summary>
    Public Function Teade(Optional ByVal vastus As DialogResult = DialogResult.OK) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not f.GetType.Name = "MessageBoxForm" Then Return False
                   Teated.Add(CStr(Väli(f, f.GetType, "msgbox_text")))
                   ' Setting DialogResult closes the modal message box.
                   f.DialogResult = vastus
                   Return True
               End Function
    End Function

    ''' <summary>Programmi enda dialoog: tegevus vajutab selle nuppe.</summary>
    Public Function Dialoog(Of T As Form)(ByVal tegevus As Action(Of T)) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Matches on type alone, so several queued responders for the same dialog type
                   ' answer its successive openings in order.
                   If Not TypeOf f Is T Then Return False
                   tegevus(CType(f, T))
                   Return True
               End Function
    End Function

    ''' <summary>Uus tühi kaust testi failidele.</summary>
    Public Function Kaust() As String
        Dim k As String = Path.Combine(Path.GetTempPath(), "belviTor-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(k)
        Return k
    End Function

    ''' <summary>Ootab, kuni kõik vastajad on oma akna saanud.</summary>
    Public Sub Oota()
        ' Gives up after 20 s, pumping messages meanwhile so the timer can still fire.
        Dim kuni As Date = Now.AddSeconds(20)
        While vastajad.Count > 0 AndAlso Now < kuni
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub
    ''' <summary>
    ''' Käivitab tegevuse uues rakendusdomeenis nagu programmi uus käivitus: mootori aseaine loeb
    ''' oma failid uuesti ja Application.Restart annab seal NotSupportedExceptioni, mitte ei
    ''' käivita testhosti uuesti. Tegevus paneb tulemused domeeni andmetesse "tulemus".
    ''' </summary>
    Public Function UuesDomeenis(ByVal tegevus As CrossAppDomainDelegate) As String()
        ' Reuses the current domain's setup, so the new domain has the same base directory and
        ' configuration; the module's shared state, thread and queue start fresh there.
        Dim d As AppDomain = AppDomain.CreateDomain("programm", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            d.DoCallBack(tegevus)
            ' Read before unloading; returns Nothing if tegevus never called Tulemus.
            Return CType(d.GetData("tulemus"), String())
        Finally
            ' The domain is unloaded even when the callback throws.
            AppDomain.Unload(d)
        End Try
    End Function

    Public Sub Tulemus(ByVal ParamArray väärtused() As String)
        ' Stores the values in whatever domain is running, which is the one UuesDomeenis reads
        ' from.
        AppDomain.CurrentDomain.SetData("tulemus", väärtused)
    End Sub

    Public Sub Tõsta(ByVal kontroll As Control, ByVal sündmus As String, ByVal e As EventArgs)
        ' Calls the protected On<event> method, e.g. "ColumnClick" calls OnColumnClick, so the
        ' handlers run as if the user had acted.
        kontroll.GetType.GetMethod("On" & sündmus, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(kontroll, New Object() {e})
    End Sub
End Module
