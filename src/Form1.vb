' A worker thread started at load alternates between writing the clock and waiting for a UDP
' datagram on port 11001, passing each result to SetData on the UI thread via Invoke. The loop
' runs until stopFlg turns nonzero, then hands SetData the shutdown step.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Public Class Form1
    Public Delegate Sub ProcBridge(ByVal type As Integer,ByVal str As String) 'デリゲート
    ''' <summary>
    ''' Nonzero ends the worker loop; it is touched only through Interlocked, across threads.
    ''' </summary>
    Dim stopFlg As Integer = 0
    Dim UdpClient As New UdpClient(11001) ' UDP通信用のポートを宣言

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no datagram for two seconds, Receive throws, the catch logs it, and the loop
        ' re-checks stopFlg.
        UdpClient.Client.ReceiveTimeout = 2000 'タイムアウトを２秒に設定
        Dim Thread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadEntry))
        Thread.Start()
    End Sub

    Private Sub ThreadEntry()
        Dim proc As New ProcBridge(AddressOf SetData)
        ' CompareExchange(0, 0) never alters the flag; it only reads it atomically.
        Do While (0 = Interlocked.CompareExchange(stopFlg, 0, 0))
            System.Threading.Thread.Sleep(1000)
            Console.WriteLine(Now)
            Me.Invoke(proc, 1, Now.ToString)
            ' IPEndPointクラスのインスタンスを作成する。
            Dim remoteEP As New IPEndPoint(IPAddress.Any, 11000)

            Try

                ' データを受信する。
                Dim rcvBytes() As Byte = UdpClient.Receive(remoteEP)
                Dim rcvMsg As String = Encoding.ASCII.GetString(rcvBytes)
                ' 受信したデータと送信者の情報をコンソールに出力する。
                Console.WriteLine(rcvMsg)
                Console.WriteLine("address:" + remoteEP.Address.ToString _
                     + "、port:" + remoteEP.Port.ToString())
                Me.Invoke(proc, 2, rcvMsg + "/" + remoteEP.Address.ToString)
                ' エラーが発生したときはその情報をコンソールに出力する。
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try
        Loop
        Me.Invoke(proc, -1, "終了処理中です...")


    End Sub


    ''' <summary>
    ''' Type 1 fills TextBox1, 2 fills TextBox2, -1 shows a message and exits; other values do
    ''' nothing.
    ''' </summary>
    Private Sub SetData(ByVal type As Integer, ByVal str As String)
        If type = 1 Then
            TextBox1.Text = str
        End If
        If type = 2 Then
            TextBox2.Text = str
        End If
        If type = -1 Then

            TextBox2.Text = str
            ' The UI thread sleeps next, so the box is repainted first to keep the message
            ' visible.
            TextBox2.Update()
            Threading.Thread.Sleep(1000)

            ' This close carries ApplicationExitCall, so FormClosing does not cancel it.
            Application.Exit()

        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Each close but the thread's own Application.Exit is cancelled and only sets the flag;
        ' the thread later calls Application.Exit, and this check then lets the form close.
        If e.CloseReason <> CloseReason.ApplicationExitCall Then

            Interlocked.Exchange(stopFlg, 1)
            e.Cancel = True
        End If

    End Sub


End Class
