Imports System.Net
Imports System.Net.Sockets

Public Class TcpIpListnerTests
    <Fact>
    Public Sub RaisesConnectedOnTheFormsThreadUntilDisposed()
        ' Binding to port 0 and stopping at once yields a port number that was free a moment ago,
        ' for the listener under test.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()

        Dim frm As New Form
        frm.Show()
        Dim listener As New TcpIpListner(port, frm)
        Dim raisedOn As Integer = -1
        Dim stream As NetworkStream = Nothing
        ' The handler records which thread raised the event and keeps the stream it was given.
        AddHandler listener.Connected, Sub(sender, e)
                                           raisedOn = Threading.Thread.CurrentThread.ManagedThreadId
                                           stream = e.Stm
                                       End Sub
        Try
            Using client As New TcpClient("127.0.0.1", port)
                client.GetStream().Write({42}, 0, 1)
                WaitFor(Function() stream IsNot Nothing, "Connected raised")
                ' Connected is raised on the form's thread, the thread that created frm, which is
                ' this test thread.
                Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, raisedOn)
                ' e.Stm is the accepted connection's stream, which carries the byte the client
                ' wrote.
                Assert.Equal(42, stream.ReadByte())
            End Using

            listener.Dispose()
            ' After Dispose nothing listens on the port, so a new connection is refused with
            ' SocketException.
            Assert.Throws(Of SocketException)(Sub() Call New TcpClient("127.0.0.1", port).Close())
        Finally
            listener.Dispose()
            frm.Close()
        End Try
    End Sub
End Class
