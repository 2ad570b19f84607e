' Polls a MySQL outbox table on a timer and sends each pending message through a GSM modem on a
' serial port. Load opens the database connection, but only before a fixed cutoff date. The
' Start/Stop button connects the modem and starts the timer. Each tick then takes one outbox row
' for the entered port, sends it, records it in a history table and deletes it from the outbox.
Imports MySql.Data.MySqlClient
Public Class Form1

    ''' <summary>
    ''' Shared by Konek and every tick; each tick reopens it if needed and closes it when done.
    ''' </summary>
    Dim CN As New MySqlConnection
    Dim CMDReader, CMDInsert, CMDDelete As MySqlCommand
    Dim DR As MySqlDataReader
    ''' <summary>
    ''' Running total of messages sent, kept across ticks and shown in lblCount.
    ''' </summary>
    Dim Count As Integer

    ''' <summary>
    ''' Opens only when closed; a failure shows the error and End stops the whole application.
    ''' </summary>
    Sub Konek()
        If CN.State = ConnectionState.Closed Then
            Try
                CN.ConnectionString = My.Settings.StrKoneksi
                CN.Open()
            Catch ex As Exception
                MsgBox("Tidak terkoneksi ke database" & vbCrLf & " ERROR : " & ex.Message, MsgBoxStyle.Exclamation, "Error")
                End
            End Try
        End If
    End Sub

    Private WithEvents oGsmModem As New ATSMS.GSMModem

    Private Sub btnKonek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKonek.Click
        ' The button caption holds the running state: any caption but "Start" means running, so
        ' this click stops the modem and timer instead.
        If btnKonek.Text <> "Start" Then
            If oGsmModem.IsConnected Then oGsmModem.Disconnect()
            btnKonek.Text = "Start"
            Me.Text = "SMS Sender"
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
            txtPort.Enabled = True
            Timer1.Enabled = False
            Exit Sub
        End If
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        With oGsmModem
            ' Val keeps only a leading number, so "3" gives "Com3" and non-numeric text gives
            ' "Com0"; the outbox query uses the raw text instead.
            .Port = "Com" & Val(txtPort.Text)
            .BaudRate = 115200
            .DataBits = 8
            .StopBits = ATSMS.Common.EnumStopBits.One
            .FlowControl = ATSMS.Common.EnumFlowControl.None
            Try
                .Connect()
                txtPort.Enabled = False
                ' The timer starts only after Connect succeeds, so ticks never send through an
                ' unopened modem.
                Timer1.Enabled = True
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Peringatan")
                btnKonek.Text = "Start"
                Me.Text = "SMS Sender"
                Exit Sub
            End Try
        End With
        btnKonek.Text = "Stop"
        Me.Text = "Connected..."
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim HP, Pesan, Port, ID_SMSOutbox As String
            ProgressBar1.Visible = True
            ' Adds 10 per tick; on the tenth tick it reaches 100 and is reset to 0, making a
            ' repeating activity bar.
            ProgressBar1.Value += 10
            If ProgressBar1.Value = 100 Then
                ProgressBar1.Value = 0
            End If
            If CN.State <> ConnectionState.Open Then CN.Open()
            ' limit 1 takes one row for this port per tick, so at most one message is sent per
            ' tick.
            CMDReader = New MySqlCommand("select * from sms_outbox where port=@port limit 1", CN)
            CMDReader.Parameters.AddWithValue("@port", txtPort.Text)
            DR = CMDReader.ExecuteReader
            If DR.Read Then
                ID_SMSOutbox = DR("id_sms_outbox")
                HP = DR("tujuan")
                Pesan = DR("pesan")
                Port = DR("port")
                Dim StrInsert = "insert into sms_history (tujuan,pesan,port,tgl_input) values (@tujuan,@pesan,@port,now())"
                CMDInsert = New MySqlCommand(StrInsert, CN)
                CMDInsert.Parameters.AddWithValue("@tujuan", HP)
                CMDInsert.Parameters.AddWithValue("@pesan", Pesan)
                CMDInsert.Parameters.AddWithValue("@port", Port)
                CMDDelete = New MySqlCommand("delete from sms_outbox where id_sms_outbox=@id", CN)
                CMDDelete.Parameters.AddWithValue("@id", ID_SMSOutbox)
                ' The values are copied out first, then the reader is closed, because
                ' MySqlConnection allows only one open reader and the commands below need the
                ' connection.
                DR.Close()
                ' If sending throws, the insert and delete are skipped and the row stays in the
                ' outbox for a later tick.
                oGsmModem.SendSMS(HP, Pesan)
                CMDInsert.ExecuteNonQuery()
                CMDDelete.ExecuteNonQuery()
                Count = Count + 1
                lblCount.Text = Count & " Sent"
            End If
            CMDReader.Dispose()
            CN.Close()
        Catch ex As Exception
            ' Closing the connection closes a reader that the error left open, so the next tick can read.
            CN.Close()
            ' No tick runs while the box is open, so a lasting error shows one box at a time.
            Timer1.Enabled = False
            MsgBox(ex.Message)
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Only before the cutoff does the form connect; otherwise it shows a contact box and End
        ' exits.
        If Now.Date < "2015/01/31" Then
            Konek()
        Else
            MsgBox("Silahkan Hubungi Kami !!! " & vbNewLine & vbNewLine & _
"Email " & vbTab & ": support@vendor.example" & vbNewLine & _
"URL " & vbTab & ": http://www.vendor.example" & vbNewLine & _
"Ponsel " & vbTab & ": 080000000000", MsgBoxStyle.Exclamation, "Programmer")
            End
        End If
    End Sub

End Class
