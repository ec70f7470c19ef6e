' Shows a 128x160 screen image streamed in pieces for one serial port, scaled into a picture box,
' with PNG snapshots and a mode that saves every frame. UpdateImage writes each message's row
' blocks into a frame buffer that persists between messages, then copies the whole buffer into a
' bitmap and draws it onto the canvas through g. changeVewSize rebuilds canvas and g at the new
' scale and redraws from that same buffer. Load, close and the play button keep the "Capture" flag
' in MainForm.CurrentCaptures in step with Comport registration, then call UpdatePorts twice in
' the same order. Load needs MainForm, PortName and a CurrentCaptures entry for the port to be set
' already.
Imports System.Windows.Forms
Imports System.Management
Imports System
Imports System.IO.Ports
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class FormCapture

    Public PortName As String = ""
    Public MainForm As Form1
    ''' <summary>
    ''' One full frame of 128*160 pixels at 3 bytes each. It keeps the last picture, so a message
    ''' only overwrites the rows it carries.
    ''' </summary>
    Private BitmapCaptureArray(61440 - 1) As Byte
    Private canvas As Image
    Private g As Graphics
    ''' <summary>
    ''' When set, every call to UpdateImage also saves a PNG.
    ''' </summary>
    Private gEnableMovie As Boolean = False
    ''' <summary>
    ''' Scale index from 0 to 2, meaning 1x, 2x or 4x.
    ''' </summary>
    Private viewSize As Integer = 0

    ' 0:organize the difference data place.
    Sub UpdateImage(ID As String, Message() As Byte)
        ' The header is 8 bytes, and the UShort at offset 4 is the block count. Each block is a
        ' 4-byte header (UShort start row posX, UShort row count sizeY) followed by sizeY*384
        ' bytes. For example, posX=10 and sizeY=2 give len=768, written to buffer bytes 3840 to
        ' 4607.
        Dim pos As Integer = 0

        If Message.Length > 0 Then
            If ID <> "" Then
                Me.Text = ID & " - OPH-5000i"
            End If
            Dim posXMAX As UShort = 0
            ' A message shorter than 8 bytes leaves the count at 0. No block is parsed, but the
            ' stored frame is still redrawn.
            If Message.Length >= 8 Then
                posXMAX = BitConverter.ToUInt16(Message, 4)
            End If
            pos = 8
            Dim FrameCount As Integer


            FrameCount = 0
            Do While posXMAX - 1 >= FrameCount
                If pos + 4 > Message.Length Then
                    Exit Do
                End If
                Dim posX = BitConverter.ToUInt16(Message, pos)
                Dim sizeY = BitConverter.ToUInt16(Message, pos + 2)
                Dim len = sizeY * 128 * 3
                pos = pos + 4
                ' A truncated block, or one that runs past the frame, stops parsing. Blocks
                ' already copied stay in the buffer.
                If pos + len > Message.Length OrElse posX * 128 * 3 + len > BitmapCaptureArray.Length Then
                    Exit Do
                End If

                'RGB(BGR) MSB<->LSB convert
                For I As Integer = pos To pos + len - 3 Step 3
                    ' Swaps the first and third byte of each pixel inside the caller's Message
                    ' array, so the caller sees it changed.
                    Dim ch As Byte = Message(I)
                    Message(I) = Message(I + 2)
                    Message(I + 2) = ch
                Next

                Array.Copy(Message, pos, BitmapCaptureArray, posX * 128 * 3, len)
                pos = pos + len
                FrameCount = FrameCount + 1
            Loop

            'const Frame Data to Managed Bitmap File
            'Bitmap clear and copy return Garbage. Graphics.Clear & DrawImage method is used.
            Dim bmpCapture As New Bitmap(128, 160, PixelFormat.Format24bppRgb)
            ' Rows of 128 pixels at 24 bits are 384 bytes, a multiple of 4, so the stride has no
            ' padding. One linear copy therefore fills every row.
            Dim bits As BitmapData = bmpCapture.LockBits(New Rectangle(0, 0, 128, 160), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            Marshal.Copy(BitmapCaptureArray, 0, bits.Scan0, BitmapCaptureArray.Length)
            bmpCapture.UnlockBits(bits)

            ' Half offset and nearest-neighbour sampling scale each source pixel to a solid 2x2 or
            ' 4x4 block without blurring.
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor

            g.DrawImage(bmpCapture, 0, 0, canvas.Width, canvas.Height)

            PictureBoxScreen.Refresh()

            bmpCapture.Dispose()

        Else
            g.Clear(Color.Black)
            PictureBoxScreen.Refresh()
        End If

        If gEnableMovie Then
            ' In movie mode this also saves the black frame drawn for an empty message.
            Button_Camera_Click(Me, Nothing)
        End If
    End Sub

    Private Sub FormCapture_Load(ByVal sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = PortName & " - OPH-5000i"
        canvas = New Bitmap(PictureBoxScreen.Width, PictureBoxScreen.Height)
        g = Graphics.FromImage(canvas)
        PictureBoxScreen.Image = canvas
        ' If the port was already marked as capturing, it is registered again so frames keep
        ' arriving.
        If Not CType(MainForm.CurrentCaptures(PortName), Hashtable)("Capture") Then
            BT_Play.Text = "⏵"
        Else
            BT_Play.Text = "⏸"
            ' add port name to capture list
            Comport.AddCaputurePort(PortName)

            MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(False, True, PortName))
            MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(True, False, ""))
        End If
    End Sub

    Private Sub FormCapture_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The drawing objects are freed first, then the port is unregistered, and its
        ' CurrentCaptures entry is removed last.
        g.Dispose()
        canvas.Dispose()
        Comport.RemoveCaputurePort(PortName)
        MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(False, True, PortName))
        MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(True, False, ""))
        MainForm.CurrentCaptures.Remove(PortName)
    End Sub

    Private Sub BT_Play_Click(sender As Object, e As EventArgs) Handles BT_Play.Click
        ' The Hashtable is changed in place and then stored back under the same key.
        Dim state As Hashtable = MainForm.CurrentCaptures(PortName)
        If Not state("Capture") Then
            BT_Play.Text = "⏸"
            state("Capture") = True
            MainForm.CurrentCaptures(PortName) = state
            Comport.AddCaputurePort(PortName)
        Else
            BT_Play.Text = "⏵"
            state("Capture") = False
            MainForm.CurrentCaptures(PortName) = state
            Comport.RemoveCaputurePort(PortName)
        End If
        MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(False, True, PortName))
        MainForm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(True, False, ""))
    End Sub

    Private Sub BT_Minus_Click(sender As Object, e As EventArgs) Handles BT_Minus.Click
        If viewSize > 0 Then
            viewSize -= 1
            changeVewSize()
        End If
    End Sub

    Private Sub BT_Plus_Click(sender As Object, e As EventArgs) Handles BT_Plus.Click
        If viewSize < 2 Then
            viewSize += 1
            changeVewSize()
        End If
    End Sub

    ''' <summary>
    ''' The picture box image is cleared after the old canvas is disposed, so the box is never left
    ''' painting a freed bitmap.
    ''' </summary>
    Private Sub changeVewSize()
        canvas.Dispose()
        g.Dispose()
        PictureBoxScreen.Image = Nothing

        Select Case viewSize
            Case 0
                Me.Size = New Size(170 + 20, 229 + 43)
                PictureBoxScreen.Size = New Size(128, 160)
            Case 1
                Me.Size = New Size(317, 454)
                PictureBoxScreen.Size = New Size(256, 320)
            Case 2
                Me.Size = New Size(573, 765)
                PictureBoxScreen.Size = New Size(512, 640)
        End Select

        ' Redraws from BitmapCaptureArray, so the current picture survives a resize without a new
        ' message.
        canvas = New Bitmap(PictureBoxScreen.Width, PictureBoxScreen.Height)
        g = Graphics.FromImage(canvas)
        PictureBoxScreen.Image = canvas

        'const Frame Data to Managed Bitmap File
        'Bitmap clear and copy return Garbage. Graphics.Clear & DrawImage method is used.
        Dim bmpCapture As New Bitmap(128, 160, PixelFormat.Format24bppRgb)
        Dim bits As BitmapData = bmpCapture.LockBits(New Rectangle(0, 0, 128, 160), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Marshal.Copy(BitmapCaptureArray, 0, bits.Scan0, BitmapCaptureArray.Length)
        bmpCapture.UnlockBits(bits)

        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor

        g.DrawImage(bmpCapture, 0, 0, canvas.Width, canvas.Height)

        PictureBoxScreen.Refresh()

        bmpCapture.Dispose()
    End Sub

    Private Sub Button_Camera_Click(sender As Object, e As EventArgs) Handles Button_Camera.Click
        Dim Folder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        ' If the Pictures folder does not exist, nothing is saved.
        If System.IO.Directory.Exists(Folder) Then
            Folder = System.IO.Path.Combine(Folder, "LogReceiverOPH")
            If Not System.IO.Directory.Exists(Folder) Then
                System.IO.Directory.CreateDirectory(Folder)
            End If

            Dim dtNow = Date.Now
            ' Fourteen timestamp digits plus three millisecond digits, so two saves in the same
            ' second still get different names.
            Dim strFilename = dtNow.ToString("yyyyMMddHHmmss") + dtNow.Millisecond.ToString("d3")

            ' Saves the scaled canvas, not the 128x160 source.
            PictureBoxScreen.Image.Save(System.IO.Path.Combine(Folder, strFilename + ".png"), ImageFormat.Png)
        End If
    End Sub

    Private Sub Button_Movie_Click(sender As Object, e As EventArgs) Handles Button_Movie.Click
        ' Snapshots are disabled while every frame is already being saved.
        Button_Camera.Enabled = False
        Button_Movie.Visible = False
        Button_MovieRec.Visible = True
        gEnableMovie = True

    End Sub

    Private Sub Button_MovieRec_Click(sender As Object, e As EventArgs) Handles Button_MovieRec.Click
        Button_MovieRec.Visible = False
        Button_Movie.Visible = True
        Button_Camera.Enabled = True
        gEnableMovie = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closing runs FormClosing, which releases the port.
        Me.Close()
    End Sub

End Class
