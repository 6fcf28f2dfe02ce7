' Schedules a chosen power action for an exact date and time, or for when a TCP message arrives on
' the loopback port, and runs it from a timer while the form hides in the tray. BtnOK_Click
' validates the input, builds the target time text, optionally starts the listener, then enables
' Timer1. Each tick compares the clock text with that target and polls the listener. Either
' trigger ends in Actions. Clicking the tray icon cancels by disabling the timer and stopping the
' listener.
Imports System.Net
Imports System.Net.Sockets


Class FrmMain
    ''' <summary>
    ''' Target moment as "dd.MM.yyyy HH:mm:ss" text, set only when a date is checked and the input
    ''' passes; Timer1_Tick compares it as text with the current time.
    ''' </summary>
    Dim datumunduhrzeit As String

    ''' <summary>
    ''' Receive buffer reused by every read in Accept; VB array bounds make it 1025 bytes.
    ''' </summary>
    Dim bytes(1024) As Byte
    Dim data As String = Nothing

    ''' <summary>
    ''' Created by Listen and still assigned after stopping, so NotifyIcon1_Click only tests for
    ''' Nothing.
    ''' </summary>
    Dim server As TcpListener

    Private Sub DatePicker_ValueChanged(sender As Object, e As EventArgs) Handles DatePicker.ValueChanged
        ' Past dates cannot be picked, and the time picker is usable only while the date box is
        ' checked.
        DatePicker.MinDate = Date.Today
        TimePicker.Enabled = DatePicker.Checked
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' At least one trigger is required: a date or the plugin message.
        If DatePicker.Checked Or CbxWinamp.Checked Then

            Dim daten_in_ordnung As Boolean = True
            If LstActions.SelectedIndex = -1 Then
                MessageBox.Show("Keine Aktion ausgewählt!")
                daten_in_ordnung = False
            End If

            ' A time at or before now is rejected only when the date is today; reparsing the time
            ' text compares just the time of day.
            If DatePicker.Checked Then
                ' Zeit vor jetzt?
                If CDate(TimePicker.Value.ToString("HH:mm:ss")) <= TimeOfDay And
                    DatePicker.Value.Date = Today Then
                    MessageBox.Show("Uhrzeit ungültig!")
                    daten_in_ordnung = False
                End If
                ' benachrichtigungssystemsteuerung..
                If daten_in_ordnung Then
                    ' Same layout as the Date.Now text built in Timer1_Tick, so a match means that
                    ' exact second.
                    datumunduhrzeit = (DatePicker.Value.ToString("dd.MM.yyyy") & " " & TimePicker.Value.ToString("HH:mm:ss"))
                    If CbxWinamp.Checked Then
                        NotifyIcon1.Text = "Poweroff: " & datumunduhrzeit & "&Winamp (" & LstActions.SelectedItem.ToString & ")"
                    Else
                        NotifyIcon1.Text = "Poweroff: " & datumunduhrzeit & " (" & LstActions.SelectedItem.ToString & ")"
                    End If
                End If
            End If
            ' Stays False when the plugin box is unchecked, so the hide-and-start step below still
            ' runs.
            Dim failed As Boolean
            ' Alles OK -> loslegen
            If daten_in_ordnung Then
                ' -------------------------- WINAMP ------------------------- '
                If CbxWinamp.Checked Then
                    ' Kann Plugin-Nachricht empfangen werden?
                    failed = Listen()
                    ' Nein? Nicht verbunden.
                    If Not failed Then
                        If DatePicker.Checked Then
                            NotifyIcon1.Text = "Poweroff: " & datumunduhrzeit & "&Winamp (" & LstActions.SelectedItem.ToString & ")"
                        Else
                            NotifyIcon1.Text = "Poweroff: Winamp (" & LstActions.SelectedItem.ToString & ")"
                        End If
                    End If
                End If
                ' Hides the form to the tray and starts the timer; a listener failure leaves the
                ' form shown.
                If Not failed Then
                    NotifyIcon1.Icon = Me.Icon
                    Me.ShowInTaskbar = False
                    Me.Visible = False
                    NotifyIcon1.Visible = True
                    Timer1.Enabled = True
                End If
            End If
        Else
            ' Fehlermeldung zu wenig Daten
            MessageBox.Show("Konfiguration unvollständig!")
        End If
    End Sub

    Private Sub NotifyIcon1_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.Click
        Timer1.Enabled = False
        ' server is set only after the plugin option was used.
        If Not server Is Nothing Then
            StopServer()
        End If
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
        Me.Visible = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Exact text match with the format built in BtnOK_Click; the tick is shorter than a second
        ' so that every second gets one.
        If DatePicker.Checked AndAlso datumunduhrzeit = Date.Now.ToString("dd.MM.yyyy HH:mm:ss") Then
            If CbxWinamp.Checked Then
                server.Stop()
            End If
            Actions()
            Timer1.Enabled = False
        End If
        ' Polling continues only while the timer is still on, which is not the case after the
        ' timed action fired.
        If CbxWinamp.Checked AndAlso Timer1.Enabled Then
            Accept()
        End If
    End Sub

    Private Sub Actions()
        NotifyIcon1.Text = "Poweroff: Aktion wurde ausgeführt."
        ' LstActions order: 0 log off, 1 restart, 2 power off, 3 lock, 4 the Suspend.Hibernate
        ' call.
        Select Case LstActions.SelectedIndex
            Case 2
                WrapExitWindows.ExitWindows(WrapExitWindows.Action.PowerOff, True)
            Case 4
                Suspend.Hibernate(False)
            Case 3
                LockWorkstation.StartLockWorkStation()
            Case 0
                WrapExitWindows.ExitWindows(WrapExitWindows.Action.LogOff, True)
            Case 1
                WrapExitWindows.ExitWindows(WrapExitWindows.Action.Restart, True)
        End Select
    End Sub

    Private Sub ÜberPoweroffToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ÜberPoweroffToolStripMenuItem.Click
        FrmInfo.Show()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Function Listen() As Boolean
        Try
            ' Fixed loopback port; if it is already bound, SocketException is shown and True
            ' (failed) is returned.
            Dim port As Int32 = 13000
            server = New TcpListener(IPAddress.Loopback, port)
            server.Start()
            Return False
        Catch e As SocketException
            MessageBox.Show("Es können keine Meldung vom Winamp-Plugin empfangen werden! Ist eine zweite Instanz von Poweroff aktiv?")
            Return True
        End Try
    End Function

    Private Sub StopServer()
        ' Disabling the timer stops both the time check and further Accept polling.
        Timer1.Enabled = False
        Try
            ' Errors while stopping are ignored.
            server.Stop()
        Catch e As SocketException
        End Try
    End Sub

    Private Sub Accept()
        Try
            ' Checking Pending keeps the tick from blocking when no client is waiting.
            If server.Pending Then
                Dim client As TcpClient = server.AcceptTcpClient
                ' Get a stream object for reading and writing
                data = Nothing
                Dim stream As NetworkStream = client.GetStream()
                Dim i As Int32
                ' Loop to receive all the data sent by the client.
                i = stream.Read(bytes, 0, bytes.Length)
                ' Reads until the client closes, keeping every chunk.
                While Not i = 0
                    ' Translate data bytes to a ASCII string.
                    data &= System.Text.Encoding.ASCII.GetString(bytes, 0, i)
                    i = stream.Read(bytes, 0, bytes.Length)
                End While
                ' Shutdown and end connection
                client.Close()
                ' Only this exact text, gathered until the client closes, triggers the action;
                ' anything else is dropped and polling goes on.
                If data = "Winampfinishedplayback" Then
                    StopServer()
                    Actions()
                End If
            End If
        Catch e As SocketException
        End Try
    End Sub
End Class
