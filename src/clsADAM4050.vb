Imports System.IO
Imports System.IO.Ports
Imports System.Text.RegularExpressions

Namespace ADAM4050

    ' Driver of the ADAM-4050 digital I/O module at address 01, over the serial port that the
    ' AdamPortName setting names, with the ADAM-4000 ASCII protocol (each command and answer ends in CR).
    Public Class clsADAM4050
        Implements IDisposable

        Private m_port As SerialPort
        Private m_blnDisposed As Boolean

        ' Opens the module's port at 9600 baud, 8 data bits, no parity, 1 stop bit.
        Public Sub InitialiseAdam4050()
            If m_port IsNot Nothing Then Return
            Dim strPortName As String = g_strAdamPortName
            If Environment.OSVersion.Platform = PlatformID.Unix AndAlso Regex.IsMatch(strPortName, "^COM[0-9]+$") Then
                strPortName = "/dev/ttyS" & (CInt(strPortName.Substring(3)) - 1)
            End If
            Dim port As New SerialPort(strPortName, 9600, Parity.None, 8, StopBits.One)
            port.ReadTimeout = 1000
            port.WriteTimeout = 1000
            port.Open()
            m_port = port
        End Sub

        ' State of digital input intChannel: $016 is answered !(outputs)(inputs)00, two hex digits each.
        Public Function ReadIO(ByVal intChannel As Integer) As Boolean
            Dim strAnswer As String = Command("$016")
            If Not Regex.IsMatch(strAnswer, "^![0-9A-Fa-f]{4}00$") Then
                Throw New IOException("ADAM-4050: unexpected answer to $016: " & strAnswer)
            End If
            Dim intInputs As Integer = Convert.ToInt32(strAnswer.Substring(3, 2), 16)
            Return (intInputs And (1 << intChannel)) <> 0
        End Function

        ' Sets digital output intChannel: #011c01 (on) or #011c00 (off), answered >.
        Public Sub SendIO(ByVal intChannel As Integer, ByVal blnState As Boolean)
            Dim strAnswer As String = Command("#011" & intChannel & "0" & If(blnState, "1", "0"))
            If strAnswer <> ">" Then
                Throw New IOException("ADAM-4050: unexpected answer to output command: " & strAnswer)
            End If
        End Sub

        Public Sub ClosePort()
            If m_port Is Nothing Then Return
            m_port.Close()
            m_port = Nothing
        End Sub

        Public Function isDispose() As Boolean
            Return m_blnDisposed
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ClosePort()
            m_blnDisposed = True
        End Sub

        ' Sends one command (opening the port when it is closed) and returns the answer without its CR;
        ' no answer within the read timeout throws TimeoutException.
        Private Function Command(ByVal strCommand As String) As String
            InitialiseAdam4050()
            m_port.DiscardInBuffer()
            m_port.Write(strCommand & vbCr)
            Return m_port.ReadTo(vbCr)
        End Function

    End Class

End Namespace
