' Accepts TCP connections on a port across all local addresses, using a background thread started
' by the constructor. Each accepted client and its stream are stored, replacing the previous ones,
' and passed to the Connected event, which runs on the supplied form's UI thread through
' BeginInvoke. Dispose stops the listener, waits for the thread to finish, then closes the last
' stored client.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net

Public Class TcpIpListner
    Implements IDisposable

#Region " EventConnected "
    Public Event Connected(ByVal sender As Object, ByVal e As ConnectedEventArgs)
    Private Delegate Sub delegateConnectedEvent(ByVal e As ConnectedEventArgs)

    Private Sub MyConnectedEvent(ByVal e As ConnectedEventArgs)
        RaiseEvent Connected(Me, e)
    End Sub

    Public Class ConnectedEventArgs
        Inherits System.EventArgs
        Public TcpClient As System.Net.Sockets.TcpClient
        Public Stm As System.Net.Sockets.NetworkStream
    End Class
#End Region

#Region "Property Commands"

    Private _PortNo As Integer
    Private _UserForm As System.Windows.Forms.Form

#End Region

#Region "The constructor and destructor"

    ''' <summary>
    ''' Listening begins here, so creating the object binds the port at once and throws if it is
    ''' already in use.
    ''' </summary>
    Public Sub New(PortNo As Integer, UserForm As System.Windows.Forms.Form)
        MyBase.New
        _PortNo = PortNo
        _UserForm = UserForm

        Dim localEndPoint As New IPEndPoint(IPAddress.Any, _PortNo)
        myListener = New TcpListener(localEndPoint)
        myListener.Start()
        myServerThread = New Thread(AddressOf ServerThread)
        myServerThread.IsBackground = True
        myServerThread.Start()
    End Sub

    Private disposedValue As Boolean = False ' 偵測多餘的呼叫

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Stopping the listener makes the blocked AcceptTcpClient fail, letting the server
            ' thread exit before Join waits on it.
            myListener.Stop()
            myServerThread.Join()
            If Not (objStm Is Nothing) Then
                objStm.Close()
            End If
            If Not (objSck Is Nothing) Then
                objSck.Close()
            End If
            objStm = Nothing
            objSck = Nothing
            myServerThread = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Private functions for internal use."

    Private myListener As TcpListener
    Private myServerThread As Thread
    Private objSck As TcpClient
    Private objStm As NetworkStream

    ' Thread signal.
    Private Sub ServerThread()
        Dim Ev As ConnectedEventArgs
        Dim objSckServer As TcpClient
        Try
            Do While (True)
                Try
                    objSckServer = myListener.AcceptTcpClient
                    ' Only the latest client is kept in these fields, and it is the one Dispose
                    ' closes.
                    objSck = objSckServer
                    objStm = objSck.GetStream
                    Ev = New ConnectedEventArgs
                    Ev.TcpClient = objSck
                    Ev.Stm = objStm
                    ' BeginInvoke queues the event on the form's thread without waiting, so the
                    ' next accept starts immediately; the form's handle must exist for this call
                    ' to succeed.
                    _UserForm.BeginInvoke(New delegateConnectedEvent(AddressOf MyConnectedEvent), New Object() {Ev})
                Catch ex As SocketException
                    Exit Do
                End Try
            Loop
        Catch ex2 As ObjectDisposedException

        End Try
    End Sub

#End Region

End Class
