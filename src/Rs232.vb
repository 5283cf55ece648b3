''' <summary>
''' Serial port for Module1's frames, on System.IO.Ports.SerialPort. Characters go out and come in
''' one byte each, in the code page that Chr and Asc use.
''' </summary>
Public Class Rs232
    Public Enum DataStopBit
        StopBit_1 = IO.Ports.StopBits.One
    End Enum

    Public Enum DataParity
        Parity_None = IO.Ports.Parity.None
    End Enum

    ' What CommEvent reports: the port's errors.
    Public Enum EventMasks
        Frame = IO.Ports.SerialError.Frame
        Overrun = IO.Ports.SerialError.Overrun
        RxOver = IO.Ports.SerialError.RXOver
        RxParity = IO.Ports.SerialError.RXParity
        TxFull = IO.Ports.SerialError.TXFull
    End Enum

    Public Event CommEvent(ByVal source As Rs232, ByVal Mask As EventMasks)

    Public Port, BaudRate, DataBit As Integer
    Public StopBit As DataStopBit
    Public Parity As DataParity
    ' Milliseconds a Read waits for its bytes.
    Public Timeout As Integer
    Public InputStreamString As String = ""

    Private WithEvents mPort As IO.Ports.SerialPort
    Private mEvents As Boolean = True

    Public Sub Open()
        mPort = New IO.Ports.SerialPort("COM" & Port, BaudRate, Parity, DataBit, StopBit)
        mPort.Open()
    End Sub

    Public Sub DisableEvents()
        mEvents = False
    End Sub

    Public WriteOnly Property Dtr() As Boolean
        Set(ByVal Value As Boolean)
            mPort.DtrEnable = Value
        End Set
    End Property

    Public WriteOnly Property Rts() As Boolean
        Set(ByVal Value As Boolean)
            mPort.RtsEnable = Value
        End Set
    End Property

    Public Sub Write(ByVal Buffer As String)
        Dim b(Len(Buffer) - 1) As Byte, i As Integer
        For i = 1 To Len(Buffer)
            b(i - 1) = Asc(Mid(Buffer, i, 1))
        Next
        mPort.Write(b, 0, b.Length)
    End Sub

    ' Raises a TimeoutException when the bytes don't all come in time; InputStreamString then holds
    ' those that did.
    Public Sub Read(ByVal Bytes As Integer)
        Dim fine As Date = Now.AddMilliseconds(Timeout)
        InputStreamString = ""
        Do While Len(InputStreamString) < Bytes
            mPort.ReadTimeout = Math.Max(1, CInt((fine - Now).TotalMilliseconds))
            InputStreamString &= Chr(mPort.ReadByte())
        Loop
    End Sub

    Private Sub mPort_ErrorReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialErrorReceivedEventArgs) Handles mPort.ErrorReceived
        If mEvents Then RaiseEvent CommEvent(Me, e.EventType)
    End Sub
End Class
