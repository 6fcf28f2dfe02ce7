Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Xunit

' Drives FrmMain as the program joins it, under Mono and Xvfb, with the Windows stand-in from stubs/.
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' The tooltip text the tests wait for as the sign that an action has run.
    ''' </summary>
    Private Const Done As String = "Poweroff: Aktion wurde ausgeführt."
    Private ReadOnly form As New FrmMain
    Private ReadOnly messages As New List(Of String)
    Private ReadOnly errors As New List(Of Exception)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI message loop, so it also fires while a modal box runs
    ''' its own loop and can close it, letting PerformClick return.
    ''' </summary>
    Private WithEvents closer As New Timer With {.Interval = 50}

    Public Sub New()
        ' Exceptions from UI event handlers arrive here instead of being lost; Dispose then fails
        ' the test that caused them.
        AddHandler Application.ThreadException, AddressOf Failed
        closer.Start()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf Failed
        closer.Stop()
        form.Dispose()
        Assert.Empty(errors)
    End Sub

    Private Sub Failed(sender As Object, e As Threading.ThreadExceptionEventArgs)
        errors.Add(e.Exception)
    End Sub

    ' Closes each message box the form opens and keeps its text.
    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        ' ToList takes a snapshot because Close changes OpenForms during the loop; every open form
        ' other than FrmMain and FrmInfo is treated as a message box.
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f IsNot FrmMain AndAlso TypeOf f IsNot FrmInfo).ToList
            ' If the box type has no msgbox_text field, GetField returns Nothing and the tick
            ' throws.
            messages.Add(CStr(box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    ''' <summary>
    ''' Pumps messages every 10 ms until the condition holds or the deadline passes, then checks
    ''' once more, so a condition met right at the deadline still counts.
    ''' </summary>
    Private Shared Function Pump(condition As Func(Of Boolean), seconds As Double) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Private Sub Schedule(at As Date, winamp As Boolean, action As Integer)
        form.DatePicker.Checked = True
        ' Both pickers get the same moment, so date and time parts agree on at.
        form.DatePicker.Value = at
        form.TimePicker.Value = at
        form.CbxWinamp.Checked = winamp
        ' An index of -1 leaves no action selected, used by the invalid-input test.
        form.LstActions.SelectedIndex = action
        form.BtnOK.PerformClick()
    End Sub

    Private Sub ClickTrayIcon()
        ' OnClick is not public, so reflection on NotifyIcon triggers the icon's click handling as
        ' a user's click would.
        GetType(NotifyIcon).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.NotifyIcon1, {EventArgs.Empty})
    End Sub

    Private Shared Sub SendToPort(ParamArray parts As String())
        Using client As New TcpClient("127.0.0.1", 13000)
            For Each part In parts
                ' part.Length serves as the byte count because ASCII encodes one byte per
                ' character.
                client.GetStream.Write(Text.Encoding.ASCII.GetBytes(part), 0, part.Length)
                client.GetStream.Flush()
                ' The pause makes each part a separate write, so the form has to join "Winamp" and
                ' "finishedplayback" across reads.
                Threading.Thread.Sleep(300)
            Next
        End Using
    End Sub

    Private Function InTray() As Boolean
        ' A scheduled form is hidden, shows its tray icon and runs Timer1.
        Return Not form.Visible AndAlso form.NotifyIcon1.Visible AndAlso form.Timer1.Enabled
    End Function

    <Fact>
    Public Sub StartShowsTheWindowWithItsFiveActions()
        Assert.Equal("Poweroff", form.Text)
        Assert.Equal({"Beenden", "Info über Poweroff"}, form.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Assert.Equal({"Benutzer abmelden", "Computer neustarten", "Computer herunterfahren", "Computer sperren", "Ruhezustand/Standby"}, form.LstActions.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub InfoMenuOpensTheAboutWindow()
        form.ÜberPoweroffToolStripMenuItem.PerformClick()
        Dim info = Application.OpenForms.OfType(Of FrmInfo).Single
        Assert.Equal("Info über Poweroff", info.Text)
        info.BtnOK.PerformClick()
        Assert.True(info.IsDisposed)
    End Sub

    <Fact>
    Public Sub BeendenClosesTheWindow()
        form.ExitToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <DllImport("libc")>
    Private Shared Function dup(fd As Integer) As Integer
    End Function

    <DllImport("libc")>
    Private Shared Function dup2(fd As Integer, target As Integer) As Integer
    End Function

    ' The stand-in prints each call to standard output, which is sent to a file meanwhile.
    <Fact>
    Public Sub EachActionReachesItsWindowsFunction()
        ' Actions is non-public; invoking it directly runs the selected action without any
        ' schedule.
        Dim actions = GetType(FrmMain).GetMethod("Actions", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim path As String = IO.Path.GetTempFileName
        ' Keeps a copy of descriptor 1 so standard output can be restored.
        Dim stdout As Integer = dup(1)
        Using file As New IO.FileStream(path, IO.FileMode.Create)
            ' Points descriptor 1 at the temp file, so whatever the native calls print lands
            ' there.
            dup2(CInt(file.SafeFileHandle.DangerousGetHandle), 1)
            Try
                For index = 0 To 4
                    form.LstActions.SelectedIndex = index
                    actions.Invoke(form, Nothing)
                Next
            Finally
                ' Restored in Finally so a throwing action cannot leave standard output
                ' redirected.
                dup2(stdout, 1)
            End Try
        End Using
        Dim calls = IO.File.ReadAllLines(path).Where(Function(l) {"ExitWindowsEx", "LockWorkStation", "SetSuspendState"}.Any(Function(f) l.StartsWith(f)))
        ' Indexes 0 to 2 carry the force bit: 0x0 Or 0x4 = 0x4, 0x2 Or 0x4 = 0x6, 0x8 Or 0x4 =
        ' 0xc; index 4 hibernates without force.
        Assert.Equal({"ExitWindowsEx(0x4, 0)", "ExitWindowsEx(0x6, 0)", "ExitWindowsEx(0xc, 0)", "LockWorkStation()", "SetSuspendState(1, 0, 0)"}, calls)
        Assert.Equal(Done, form.NotifyIcon1.Text)
    End Sub

    <Fact>
    Public Sub DateScheduleRunsItsActionInItsSecond()
        ' Two seconds ahead, with four seconds of pumping below to reach it.
        Dim at As Date = Date.Now.AddSeconds(2)
        Schedule(at, False, 3)
        Assert.True(InTray())
        Assert.Equal("Poweroff: " & at.ToString("dd.MM.yyyy HH:mm:ss") & " (Computer sperren)", form.NotifyIcon1.Text)
        Assert.True(Pump(Function() form.NotifyIcon1.Text = Done, 4))
        ' Timer1 stops once the action has run.
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub TrayClickCancelsADateSchedule()
        Schedule(Date.Now.AddSeconds(2), False, 3)
        Assert.True(InTray())
        ClickTrayIcon()
        Assert.True(form.Visible)
        ' Rescheduling with CbxWinamp only drops the date, so nothing runs when the first moment
        ' passes during the three seconds of pumping.
        form.DatePicker.Checked = False
        form.CbxWinamp.Checked = True
        form.BtnOK.PerformClick()
        Assert.False(Pump(Function() form.NotifyIcon1.Text = Done, 3))
        ClickTrayIcon()
    End Sub

    <Fact>
    Public Sub WinampMessageInTwoWritesRunsTheActionAndFreesThePort()
        form.CbxWinamp.Checked = True
        form.LstActions.SelectedIndex = 4
        form.BtnOK.PerformClick()
        ' A CbxWinamp-only schedule shows "Winamp" where the date would be.
        Assert.Equal("Poweroff: Winamp (Ruhezustand/Standby)", form.NotifyIcon1.Text)
        ' Sending runs on its own thread because it sleeps between writes while this thread must
        ' pump for the form to read.
        Dim sender As New Threading.Thread(Sub() SendToPort("Winamp", "finishedplayback"))
        sender.Start()
        Assert.True(Pump(Function() form.NotifyIcon1.Text = Done, 5))
        sender.Join()
        ' Binding port 13000 again succeeds only if the form released its listener; otherwise
        ' Start throws a SocketException.
        Dim again As New TcpListener(IPAddress.Loopback, 13000)
        again.Start()
        again.Stop()
    End Sub

    <Fact>
    Public Sub DateAndWinampWithTheLongestActionGoesToTheTray()
        ' One hour ahead with index 2, combining date and CbxWinamp.
        Schedule(Date.Now.AddHours(1), True, 2)
        Assert.True(InTray())
        ClickTrayIcon()
        Assert.True(form.Visible)
        ' After the tray click nothing listens on port 13000, so connecting fails.
        Assert.Throws(Of SocketException)(Sub() SendToPort("Winampfinishedplayback"))
    End Sub

    <Fact>
    Public Sub InvalidInputKeepsTheWindowUp()
        ' Three invalid tries in a row: nothing configured, no action, a past time; the closer
        ' records their texts in this order.
        form.BtnOK.PerformClick()
        Schedule(Date.Now.AddMinutes(1), False, -1)
        Schedule(Date.Now.AddMinutes(-1), False, 0)
        Assert.Equal({"Konfiguration unvollständig!", "Keine Aktion ausgewählt!", "Uhrzeit ungültig!"}, messages)
        Assert.True(form.Visible)
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub TakenPortKeepsTheWindowUp()
        ' Holding port 13000 first makes the form's listener fail; Finally frees the port even if
        ' the click throws.
        Dim other As New TcpListener(IPAddress.Loopback, 13000)
        other.Start()
        Try
            form.CbxWinamp.Checked = True
            form.LstActions.SelectedIndex = 0
            form.BtnOK.PerformClick()
        Finally
            other.Stop()
        End Try
        Assert.StartsWith("Es können keine Meldung vom Winamp-Plugin empfangen werden!", Assert.Single(messages))
        Assert.True(form.Visible)
        Assert.False(form.Timer1.Enabled)
    End Sub
End Class
