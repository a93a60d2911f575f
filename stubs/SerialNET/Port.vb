' Stand-in for the SerialNET serial port component (class Port, its Parity and StopBits enums and
' License): a port with start and end triggers that raises OnRead once for each frame it receives.
' Written over System.IO.Ports.SerialPort with just the members that the program calls.
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Namespace SerialNET

    Public Enum Parity
        None
        Odd
        Even
        Mark
        Space
    End Enum

    Public Enum StopBits
        One
        Two
    End Enum

    ' The key check belongs to the maker's component: this stand-in only keeps the key it is given.
    Public Class License
        Public Property LicenseKey As String
    End Class

    Public Class Port
        Implements IDisposable

        Public Event OnRead(ByVal data As String)

        Public Property ComPort As String = "1"
        Public Property BaudRate As Integer = 9600
        Public Property ByteSize As Integer = 8
        Public Property Parity As Parity = Parity.None
        Public Property StopBits As StopBits = StopBits.One
        Public Property StartTrigger As String = ""
        Public Property EndTrigger As String = ""

        Private m_port As SerialPort
        Private m_reader As Thread
        Private m_running As Boolean
        Private m_context As SynchronizationContext = SynchronizationContext.Current

        Public Property Enabled As Boolean
            Get
                Return m_port IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso m_port Is Nothing Then
                    Open()
                ElseIf Not value AndAlso m_port IsNot Nothing Then
                    Close()
                End If
            End Set
        End Property

        ' "3" is the third COM port; any other text is the device's own name or path.
        Private Function PortName() As String
            Dim n As Integer
            If Not Integer.TryParse(ComPort, n) Then Return ComPort
            If Environment.OSVersion.Platform = PlatformID.Unix Then Return "/dev/ttyS" & (n - 1)
            Return "COM" & n
        End Function

        Private Sub Open()
            Dim port As New SerialPort(PortName(), BaudRate, CType([Enum].Parse(GetType(IO.Ports.Parity), Parity.ToString()), IO.Ports.Parity), ByteSize,
                                       If(StopBits = StopBits.Two, IO.Ports.StopBits.Two, IO.Ports.StopBits.One))
            port.ReadTimeout = 200
            port.Open()
            port.DiscardInBuffer() ' as on a real port, what came while it was closed is gone
            If SynchronizationContext.Current IsNot Nothing Then m_context = SynchronizationContext.Current
            m_port = port
            m_running = True
            m_reader = New Thread(AddressOf ReadLoop)
            m_reader.IsBackground = True
            m_reader.Start(port)
        End Sub

        Private Sub Close()
            Dim port As SerialPort = m_port
            m_running = False
            m_port = Nothing
            If m_reader IsNot Nothing AndAlso m_reader IsNot Thread.CurrentThread Then m_reader.Join()
            m_reader = Nothing
            port.Close()
        End Sub

        Private Sub ReadLoop(ByVal state As Object)
            Dim port As SerialPort = CType(state, SerialPort)
            Dim bytes(255) As Byte
            Dim pending As New StringBuilder()
            Do While m_running
                Dim count As Integer
                Try
                    count = port.Read(bytes, 0, bytes.Length)
                Catch ex As TimeoutException
                    Continue Do
                Catch ex As Exception
                    Exit Do ' the device went away: no more frames until the port is opened again
                End Try
                pending.Append(Encoding.GetEncoding(28591).GetString(bytes, 0, count))
                For Each frame As String In TakeFrames(pending)
                    Raise(frame)
                Next
            Loop
        End Sub

        ' Removes each complete frame (ended by EndTrigger) from the pending text and returns the
        ' text of each since StartTrigger, without the triggers.
        Private Function TakeFrames(ByVal pending As StringBuilder) As List(Of String)
            Dim frames As New List(Of String)
            If String.IsNullOrEmpty(EndTrigger) Then Return frames
            Dim text As String = pending.ToString()
            Dim endAt As Integer = text.IndexOf(EndTrigger, StringComparison.Ordinal)
            Do While endAt >= 0
                Dim frame As String = text.Substring(0, endAt)
                text = text.Substring(endAt + EndTrigger.Length)
                If String.IsNullOrEmpty(StartTrigger) Then
                    frames.Add(frame)
                Else
                    Dim startAt As Integer = frame.LastIndexOf(StartTrigger, StringComparison.Ordinal)
                    If startAt >= 0 Then frames.Add(frame.Substring(startAt + StartTrigger.Length))
                End If
                endAt = text.IndexOf(EndTrigger, StringComparison.Ordinal)
            Loop
            pending.Length = 0
            pending.Append(text)
            Return frames
        End Function

        Private Sub Raise(ByVal frame As String)
            If m_context Is Nothing Then
                RaiseEvent OnRead(frame)
            Else
                m_context.Post(Sub(s) RaiseEvent OnRead(CStr(s)), frame)
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Enabled = False
        End Sub

    End Class

End Namespace
