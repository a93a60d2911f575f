Imports System.IO.Ports
Imports System.Threading.Tasks

''' <summary>
''' The program's driver of the ADAM-4050 module against the module's stand-in.
''' </summary>
Public Class Adam4050Tests
    Implements IDisposable

    Private ReadOnly m_strSavedPort As String = g_strAdamPortName

    Public Sub New()
        g_strAdamPortName = Env("KB_ADAM_PORT")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SetInputs("1111111")
        g_strAdamPortName = m_strSavedPort
    End Sub

    <Fact>
    Public Sub ReadIO_ReadsInputs_SendIO_SetsOutputs()
        SetInputs("1011111")
        Using adam As New ADAM4050.clsADAM4050
            adam.InitialiseAdam4050()
            Assert.True(adam.ReadIO(0))
            Assert.False(adam.ReadIO(1))

            adam.SendIO(3, True)
            Assert.Equal("1", Output(3))
            ' Outputs are set again after the port was closed.
            adam.ClosePort()
            adam.SendIO(3, False)
            Assert.Equal("0", Output(3))
            Assert.False(adam.isDispose())
            adam.Dispose()
            Assert.True(adam.isDispose())
        End Using
    End Sub

    <Fact>
    Public Sub ReadIO_MalformedAnswer_Throws()
        ' The driver talks to the reader's line instead, whose other end answers the command wrongly.
        g_strAdamPortName = Env("KB_RFID_PORT")
        Using other As New SerialPort(Env("KB_RFID_READER"), 9600, Parity.None, 8, StopBits.One)
            other.ReadTimeout = 5000
            other.Open()
            Dim answer As Task = Task.Run(Sub()
                                              Assert.Equal("$016", other.ReadTo(vbCr))
                                              other.Write("!0A" & vbCr)
                                          End Sub)
            Using adam As New ADAM4050.clsADAM4050
                Assert.Throws(Of IOException)(Sub() adam.ReadIO(0))
            End Using
            answer.Wait()
        End Using
    End Sub

End Class
