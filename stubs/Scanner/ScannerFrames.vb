' Stand-in (see the README): the scanner's side of the frame format, shared by the stand-in
' scanner and the tests' scanner peer.

Friend Module ScannerFrames
    ''' <summary>
    ''' What the program answers to a whole frame.
    ''' </summary>
    Public ReadOnly Ack As Byte() = {&HFF, &HFF, &H0, &H0, &HFE, &HFF}

    ''' <summary>
    ''' A record: word count, sequence, PSW, tick (48 bits from V2 on), text in code page 437
    ''' padded with NUL to an even length. The word count is the record's length in words, less one.
    ''' </summary>
    Public Function Record(ByVal seq As UInteger, ByVal psw As UShort, ByVal tick As ULong, ByVal text As String, ByVal wideTick As Boolean) As Byte()
        Dim body As New List(Of Byte)
        body.AddRange(BitConverter.GetBytes(seq))
        body.AddRange(BitConverter.GetBytes(psw))
        body.AddRange(BitConverter.GetBytes(CUInt(tick And &HFFFFFFFFUL)))
        If wideTick Then body.AddRange(BitConverter.GetBytes(CUShort(tick >> 32)))
        body.AddRange(System.Text.Encoding.GetEncoding(437).GetBytes(text))
        If body.Count Mod 2 = 1 Then body.Add(0)
        Return BitConverter.GetBytes(CShort(body.Count \ 2)).Concat(body).ToArray()
    End Function

    ''' <summary>
    ''' A frame: FA FB FC, FD + version, the terminal ID from V2 on, the payload's length in words,
    ''' the payload, FE FF.
    ''' </summary>
    Public Function Frame(ByVal version As Integer, ByVal terminalId As UShort, ByVal ParamArray records As Byte()()) As Byte()
        Dim payload As Byte() = records.SelectMany(Function(r) r).ToArray()
        Dim f As New List(Of Byte) From {&HFA, &HFB, &HFC, CByte(&HFD + version)}
        If version >= 2 Then f.AddRange(BitConverter.GetBytes(terminalId))
        f.AddRange(BitConverter.GetBytes(CUShort(payload.Length \ 2)))
        f.AddRange(payload)
        f.AddRange({CByte(&HFE), CByte(&HFF)})
        Return f.ToArray()
    End Function
End Module
