Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports BROADCAST_RECEIVE
Imports Xunit

' Each test runs a real Form1, which binds UDP port 11001, so the tests of this one class run one at a time.
Public Class Form1Tests
    Implements IDisposable

    Private form As Form1
    Private ReadOnly ui As Thread
    Private ReadOnly shown As New List(Of String) ' "<box name><tab><text>" for each text a box showed
    Private ReadOnly closeCancels As New List(Of Boolean)

    Public Sub New()
        Dim ready As New ManualResetEvent(False)
        ui = New Thread(
            Sub()
                form = New Form1()
                For Each box As Control In {form.Controls("TextBox1"), form.Controls("TextBox2")}
                    AddHandler box.TextChanged, Sub() Record(box.Name & vbTab & box.Text)
                Next
                AddHandler form.FormClosing, Sub(sender, e) closeCancels.Add(e.Cancel)
                AddHandler form.Shown, Sub() ready.Set()
                Application.Run(form)
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ready.WaitOne(10000), "Form1 was not shown")
    End Sub

    Private Sub Record(entry As String)
        SyncLock shown
            shown.Add(entry)
        End SyncLock
    End Sub

    ' Waits until box shows text (any text when it is Nothing) after entry number after; returns that entry's number.
    Private Function WaitFor(box As String, Optional text As String = Nothing, Optional after As Integer = -1) As Integer
        Dim limit = Now.AddSeconds(10)
        Do
            SyncLock shown
                For i = after + 1 To shown.Count - 1
                    If If(text Is Nothing, shown(i).StartsWith(box & vbTab), shown(i) = box & vbTab & text) Then Return i
                Next
            End SyncLock
            Assert.True(Now < limit, box & " never showed " & text)
            Thread.Sleep(50)
        Loop
    End Function

    Private Sub CloseForm()
        form.Invoke(New MethodInvoker(AddressOf form.Close))
    End Sub

    Private Shared Sub Send(message As String)
        Using sender As New UdpClient()
            Dim bytes = Encoding.ASCII.GetBytes(message)
            sender.Send(bytes, bytes.Length, "127.0.0.1", 11001)
        End Using
    End Sub

    <Fact>
    Public Sub ClockShowsTheTimeAndIsRenewedOnEachPass()
        Dim first = WaitFor("TextBox1")
        Dim second = WaitFor("TextBox1", after:=first)
        SyncLock shown
            Assert.NotEqual(shown(first), shown(second))
            Assert.InRange(Date.Parse(shown(second).Split(vbTab)(1)), Now.AddSeconds(-5), Now)
        End SyncLock
    End Sub

    <Fact>
    Public Sub ShowsEachMessageWithItsSenderAlsoAfterAPassThatTimedOut()
        Send("first")
        Dim first = WaitFor("TextBox2", "first/127.0.0.1")
        ' Between these two clock ticks a pass waited 2 s for a datagram and timed out.
        WaitFor("TextBox1", after:=WaitFor("TextBox1", after:=first))
        Send("second")
        WaitFor("TextBox2", "second/127.0.0.1", first)
    End Sub

    <Fact>
    Public Sub EachCloseIsCancelledThenTheLoopEndsAndTheProgramExits()
        ' A second close before the loop ends must be cancelled too, or the loop's next Invoke meets a disposed form.
        CloseForm()
        CloseForm()
        Assert.Equal({True, True}, closeCancels.ToArray())
        WaitFor("TextBox2", "終了処理中です...")
        Assert.True(ui.Join(5000), "Application.Run did not return")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If ui.IsAlive Then CloseForm()
        Assert.True(ui.Join(10000), "Form1 did not close")
        ' Form1 never closes its UdpClient (the program's exit does); closing it frees port 11001 for the next test.
        Dim field = GetType(Form1).GetField("UdpClient", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CType(field.GetValue(form), UdpClient).Close()
    End Sub
End Class
