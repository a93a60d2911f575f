' Stand-in for the ADAM-4050 digital I/O module (a device), address 01, on a serial port
' (here one end of a pseudo-terminal pair). It answers the two ADAM-4000 ASCII commands that the
' program sends, each ending in CR:
'   $016      -> !(outputs)(inputs)00, two hex digits each
'   #011c0d   -> >  (sets digital output c to d, 0 or 1)
' Its 7 inputs are read from the inputs file before each answer: one line of 0/1 characters,
' input 0 first (all 1 until the file first holds a line). Its 8 outputs are written to the outputs
' file in the same form (output 0 first) and printed, once the port is open and on each change.
' Usage: Adam4050Sim <port> <inputs file> <outputs file>
Imports System.IO
Imports System.IO.Ports
Imports System.Text.RegularExpressions

Module Adam4050Sim

    Private m_outputs As Integer
    Private m_inputs As Integer = &H7F

    Sub Main(ByVal args() As String)
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: Adam4050Sim <port> <inputs file> <outputs file>")
            Environment.Exit(2)
        End If
        Dim inputsFile As String = args(1)
        Dim outputsFile As String = args(2)
        Using port As New SerialPort(args(0), 9600, Parity.None, 8, StopBits.One)
            port.Open()
            ShowOutputs(outputsFile) ' the outputs file appearing tells that the module is ready
            Do
                Dim reply As String = Answer(port.ReadTo(vbCr).Trim(ChrW(10)), inputsFile, outputsFile)
                If reply IsNot Nothing Then port.Write(reply & vbCr)
            Loop
        End Using
    End Sub

    ' The answer to one command, or Nothing for any other.
    Private Function Answer(ByVal command As String, ByVal inputsFile As String, ByVal outputsFile As String) As String
        If command = "$016" Then
            Return "!" & m_outputs.ToString("X2") & ReadInputs(inputsFile).ToString("X2") & "00"
        End If
        Dim setOutput As Match = Regex.Match(command, "^#011([0-7])0([01])$")
        If setOutput.Success Then
            Dim bit As Integer = 1 << CInt(setOutput.Groups(1).Value)
            Dim outputs As Integer = If(setOutput.Groups(2).Value = "1", m_outputs Or bit, m_outputs And Not bit)
            If outputs <> m_outputs Then
                m_outputs = outputs
                ShowOutputs(outputsFile)
            End If
            Return ">"
        End If
        Return Nothing
    End Function

    Private Function ReadInputs(ByVal inputsFile As String) As Integer
        ' A missing or empty file (one being rewritten) leaves the inputs as they were.
        Dim line As String = ""
        If File.Exists(inputsFile) Then line = File.ReadAllText(inputsFile).Trim()
        If line = "" Then Return m_inputs
        m_inputs = 0
        For channel As Integer = 0 To Math.Min(line.Length, 7) - 1
            If line(channel) = "1"c Then m_inputs = m_inputs Or (1 << channel)
        Next
        Return m_inputs
    End Function

    Private Sub ShowOutputs(ByVal outputsFile As String)
        Dim bits As String = ""
        For channel As Integer = 0 To 7
            bits &= If((m_outputs And (1 << channel)) <> 0, "1", "0")
        Next
        File.WriteAllText(outputsFile, bits & vbLf)
        Console.WriteLine("outputs " & bits)
    End Sub

End Module
