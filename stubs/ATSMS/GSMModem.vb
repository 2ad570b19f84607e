' Stand-in for the ATSMS library, which can't be had here: a GSM modem driven with AT commands
' over its port, opened as files (a relative name such as "Com3" is the file Com3 in the working folder).
Imports System.IO
Imports System.Text

Public Class GSMModem
    Public Property Port As String
    Public Property BaudRate As Integer
    Public Property DataBits As Integer
    Public Property StopBits As Common.EnumStopBits
    Public Property FlowControl As Common.EnumFlowControl
    ' One stream each way: a single FileStream that reads and writes garbles the talk on a pty under Mono.
    Private Reader, Writer As FileStream

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return Writer IsNot Nothing
        End Get
    End Property

    Public Sub Connect()
        Reader = New FileStream(Port, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Writer = New FileStream(Port, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Try
            Command("AT" & vbCr, "OK")
        Catch
            Disconnect()
            Throw
        End Try
    End Sub

    Public Sub Disconnect()
        Reader.Dispose()
        Writer.Dispose()
        Reader = Nothing
        Writer = Nothing
    End Sub

    Public Sub SendSMS(number As String, text As String)
        Command("AT+CMGF=1" & vbCr, "OK")
        Command("AT+CMGS=""" & number & """" & vbCr, "> ")
        Command(text & Chr(26), "OK")
    End Sub

    ' Writes a command and reads the modem's answer until it holds the expected reply; ERROR or no answer throws.
    Private Sub Command(line As String, expected As String)
        Dim bytes = Encoding.ASCII.GetBytes(line)
        Writer.Write(bytes, 0, bytes.Length)
        Writer.Flush()
        Dim answer As New StringBuilder, buffer(255) As Byte
        Do Until answer.ToString().Contains(expected)
            Dim read = Reader.ReadAsync(buffer, 0, buffer.Length)
            If Not read.Wait(5000) OrElse read.Result = 0 Then
                Throw New IOException("No answer from the modem on " & Port & " to " & line.Trim())
            End If
            answer.Append(Encoding.ASCII.GetString(buffer, 0, read.Result))
            If answer.ToString().Contains("ERROR") Then
                Throw New IOException("The modem answered ERROR to " & line.Trim())
            End If
        Loop
    End Sub
End Class

Namespace Common
    Public Enum EnumStopBits
        One = 1
    End Enum

    Public Enum EnumFlowControl
        None = 0
    End Enum
End Namespace
