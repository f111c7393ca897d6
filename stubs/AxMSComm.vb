' Stand-in for the MSComm ActiveX serial control (AxMSCommLib.AxMSComm), a Windows COM control
' that can't be had here. It does the control's work over System.IO.Ports.SerialPort and, like
' the control, is invisible at run time.

Namespace MSCommLib
    Public Enum OnCommConstants As Short
        comEvReceive = 2
    End Enum
End Namespace

Namespace AxMSCommLib

    Public Class AxMSComm
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly port As New SerialPort With {.Encoding = System.Text.Encoding.GetEncoding(28591)}
        ' SerialPort.DataReceived is not raised reliably on Mono, so the port is polled on the UI
        ' thread, where OnComm handlers may touch controls.
        Private WithEvents poll As New Timer With {.Interval = 20}

        Public Event OnComm As EventHandler

        Public Property ContainingControl As ContainerControl
        Public Property OcxState As AxHost.State
        Public Property CommPort As Short = 1
        Public Property Settings As String = "9600,N,8,1"
        Public Property RThreshold As Short
        Public Property RTSEnable As Boolean
        Public Property InputLen As Short
        Public Property CommEvent As Short

        Public Sub New()
            Visible = False
        End Sub

        ' Opening takes CommPort as port "COM" & n and Settings as "baud,parity,data bits,stop bits".
        Public Property PortOpen As Boolean
            Get
                Return port.IsOpen
            End Get
            Set(ByVal value As Boolean)
                If value = port.IsOpen Then Return
                If value Then
                    Dim parts As String() = Settings.Split(","c)
                    port.PortName = "COM" & CommPort
                    port.BaudRate = CInt(parts(0))
                    port.Parity = CType("NOEMS".IndexOf(parts(1).ToUpper()), Parity)
                    port.DataBits = CInt(parts(2))
                    port.StopBits = If(parts(3) = "2", StopBits.Two, If(parts(3) = "1.5", StopBits.OnePointFive, StopBits.One))
                    port.RtsEnable = RTSEnable
                    port.Open()
                Else
                    port.Close()
                End If
                poll.Enabled = value
            End Set
        End Property

        ' What has arrived: all of it with InputLen 0, else at most InputLen characters.
        Public ReadOnly Property Input As String
            Get
                Dim count As Integer = port.BytesToRead
                If InputLen > 0 Then count = Math.Min(count, InputLen)
                Dim buffer(count - 1) As Char
                Return New String(buffer, 0, port.Read(buffer, 0, count))
            End Get
        End Property

        Public WriteOnly Property Output As String
            Set(ByVal value As String)
                port.Write(value)
            End Set
        End Property

        Private Sub poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles poll.Tick
            If RThreshold > 0 AndAlso port.IsOpen AndAlso port.BytesToRead >= RThreshold Then
                CommEvent = MSCommLib.OnCommConstants.comEvReceive
                RaiseEvent OnComm(Me, EventArgs.Empty)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                poll.Dispose()
                port.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
