' Tests of SMS Gateway through Form1 as the program runs it, behind the expiry check: Form1 is
' created, not shown. Needs an X display, the MariaDB with kapal that .ci/run serves, socat and xdotool.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Base As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Gateway As New Form1
    Private ReadOnly Modems As New List(Of Process)
    ' "caption: text" of each message box that showed.
    Private ReadOnly Boxes As New List(Of String)

    <Fact>
    Public Sub LaunchShowsTheProgrammerBoxAndEnds()
        Dim app = Process.Start(New ProcessStartInfo("mono", "SMSGateway.exe") With {.WorkingDirectory = Base, .UseShellExecute = False})
        Try
            Dim box = Run("timeout", "60 xdotool search --sync --name ^Programmer$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.NotEmpty(box)
            Run("xdotool", "key --window " & box(0) & " Return")
            Assert.True(app.WaitForExit(30000), "the program did not end after the Programmer box")
        Finally
            If Not app.HasExited Then app.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub KonekOpensKapal()
        Gateway.Konek()
        Dim connection As MySqlConnection = GetType(Form1).GetField("CN", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Gateway)
        Assert.Equal(ConnectionState.Open, connection.State)
        Assert.Equal("kapal", connection.Database)
    End Sub

    <Fact>
    Public Sub StartAndStopTheModem()
        Connect("5")
        Raise(Gateway.Timer1, "OnTick")
        Raise(Gateway.btnKonek, "OnClick")
        Assert.Empty(Boxes)
        Assert.Equal("Start", Gateway.btnKonek.Text)
        Assert.Equal("SMS Sender", Gateway.Text)
        Assert.True(Gateway.txtPort.Enabled)
        Assert.False(Gateway.Timer1.Enabled)
        Assert.False(Gateway.ProgressBar1.Visible)
        Assert.Equal(0, Gateway.ProgressBar1.Value)
    End Sub

    <Fact>
    Public Sub StartOnAPortWithNoModemWarns()
        Gateway.txtPort.Text = "x"
        Raise(Gateway.btnKonek, "OnClick")
        Assert.StartsWith("Peringatan: ", Assert.Single(Boxes))
        Assert.Equal("Start", Gateway.btnKonek.Text)
        Assert.False(Gateway.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub TicksSendTheQueueOfThePortInOrder()
        Dim got = Connect("6")
        Query("insert into sms_outbox (tujuan, pesan, port) values (@p0, @p1, @p2), (@p3, @p4, @p5), (@p6, @p7, @p8)",
              "0811", "satu", "6", "0812", "dua", "6", "0813", "lain", "7")
        For tick = 1 To 3
            Raise(Gateway.Timer1, "OnTick")
        Next
        Assert.Empty(Boxes)
        Assert.Equal({"0811 satu 6", "0812 dua 6"}, Query("select concat_ws(' ', tujuan, pesan, port) from sms_history where tgl_input > now() - interval 1 minute"))
        Assert.Equal({"0813 lain 7"}, Query("select concat_ws(' ', tujuan, pesan, port) from sms_outbox"))
        Assert.Equal({"0811" & vbTab & "satu", "0812" & vbTab & "dua"}, File.ReadAllLines(got))
        Assert.Equal("2 Sent", Gateway.lblCount.Text)
        Assert.Equal(30, Gateway.ProgressBar1.Value)
        For tick = 4 To 10
            Raise(Gateway.Timer1, "OnTick")
        Next
        Assert.Equal(0, Gateway.ProgressBar1.Value)
    End Sub

    <Fact>
    Public Sub ModemErrorShowsInABoxAndIsNotCounted()
        Connect("8")
        Query("insert into sms_outbox (tujuan, pesan, port) values (@p0, @p1, @p2)", "", "kosong", "8")
        ' The box stays open past Timer1's interval: no tick may open another on top of it.
        Raise(Gateway.Timer1, "OnTick", 2500)
        Assert.Contains("ERROR", Assert.Single(Boxes))
        Assert.Equal("0", Gateway.lblCount.Text)
        Assert.True(Gateway.Timer1.Enabled)
        ' The message that did not go out stays queued and is not logged as sent.
        Assert.Equal({" kosong 8"}, Query("select concat_ws(' ', tujuan, pesan, port) from sms_outbox"))
        Assert.Empty(Query("select tujuan from sms_history"))
    End Sub

    ' Empties kapal, connects the form and starts it on port N with its modem stand-in, checking what
    ' Start shows. Timer1 fires by itself only inside a box's loop; the tests raise its ticks. Returns
    ' the file where the stand-in writes what it got.
    Private Function Connect(port As String) As String
        Query("delete from sms_outbox")
        Query("delete from sms_history")
        Dim got = StartModem(port)
        Gateway.Konek()
        Gateway.txtPort.Text = port
        Raise(Gateway.btnKonek, "OnClick")
        Assert.True(Gateway.btnKonek.Text = "Stop", String.Join("|", Boxes))
        Assert.Equal("Connected...", Gateway.Text)
        Assert.False(Gateway.txtPort.Enabled)
        Assert.True(Gateway.Timer1.Enabled)
        Return got
    End Function

    Private Function StartModem(port As String) As String
        Dim got = Path.GetFullPath("got" & port & ".txt")
        File.Delete(got)
        Modems.Add(Process.Start("socat", "pty,raw,echo=0,link=Com" & port & " EXEC:""python3 " & Path.Combine(Base, "modem") & " " & got & """"))
        For wait = 1 To 50
            If File.Exists("Com" & port) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return got
    End Function

    ' Raises a control's event through its protected On... method, meanwhile closing and noting every
    ' closeAfter ms each message box that is open.
    Private Sub Raise(target As Object, method As String, Optional closeAfter As Integer = 100)
        Using closer As New Timer With {.Interval = closeAfter}
            AddHandler closer.Tick,
                Sub()
                    Dim open = Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    ' Boxes piled on boxes: Timer1 stops, else its ticks would open them faster than they close.
                    If open.Count > 1 Then Gateway.Timer1.Enabled = False
                    For Each box In open
                        Boxes.Add(box.Text & ": " & box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                        box.Close()
                    Next
                End Sub
            closer.Start()
            target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
        End Using
    End Sub

    Private Function Query(sql As String, ParamArray values() As Object) As String()
        Using connection As New MySqlConnection("server=localhost;user=root;database=kapal"), command As New MySqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Using reader = command.ExecuteReader()
                Dim rows As New List(Of String)
                Do While reader.Read()
                    rows.Add(reader.GetString(0))
                Loop
                Return rows.ToArray()
            End Using
        End Using
    End Function

    Private Function Run(file As String, arguments As String) As String
        Using process = Diagnostics.Process.Start(New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Gateway.Dispose()
        For Each modem In Modems
            Run("kill", modem.Id.ToString())
        Next
    End Sub
End Class
