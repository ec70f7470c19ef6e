' Locates AppLoad through the Windows file-type registry. The open command registered for
' appload_auto_file is read from HKEY_CLASSES_ROOT, following the key's default value to another
' type when it has no shell subkey, and its trailing argument is cut off to leave the executable
' path. The public lookups return that path or its folder, or Nothing when nothing is registered.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Module Module1
    Public Function GetAppLoadFolder() As String
        Dim commnad As String = FindAssociatedCommand("appload_auto_file")
        ' An empty command means no association, and returning Nothing here keeps the parser from
        ' receiving empty input.
        If (commnad = "") Then
            Return Nothing
        End If

        Return System.IO.Path.GetDirectoryName( _
            GetPathFromCommand(commnad))
    End Function

    Public Function GetAppLoadPath() As String
        Dim commnad As String = FindAssociatedCommand("appload_auto_file")
        If (commnad = "") Then
            Return Nothing
        End If

        Return GetPathFromCommand(commnad)
    End Function

    Public Function IsAppLoadRunning() As Boolean
        Dim processes As Process()
        processes = System.Diagnostics.Process.GetProcessesByName("AppLoad")
        If (processes.Length > 0) Then
            Return True
        End If
        Return False
    End Function

    Friend Function GetPathFromCommand(ByVal command As String) As String
        Dim args As String()
        Dim reader As StreamReader
        Dim stream As MemoryStream
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser

        ' Wrapping the command in a UTF-16 memory stream lets TextFieldParser split it on spaces;
        ' quotes stay literal, so a quoted path with spaces splits into several fields.
        Dim byteArray As Byte() = System.Text.Encoding.Unicode.GetBytes(command)
        stream = New MemoryStream(byteArray, False)
        reader = New StreamReader(stream, System.Text.Encoding.Unicode)

        parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(reader)
        With parser
            .Delimiters = {" "}
            .HasFieldsEnclosedInQuotes = False

            args = .ReadFields
            .Dispose()
        End With
        reader.Dispose()
        stream.Dispose()

        ' Drops the last field and trims, e.g. "C:\Tools\AppLoad.exe %1" loses "%1" (2 chars),
        ' giving "C:\Tools\AppLoad.exe"; a command of one field is the path itself. The command
        ' must not be empty; callers check this.
        Return command.Substring(0, command.Length _
            - If(args.Length() > 1, args(args.Length() - 1).Length, 0)).Trim
    End Function

    Friend Function FindAssociatedCommand(ByVal extName As String) _
        As String

        ' Passing "open" explicitly means the default-verb lookup below is never used from this
        ' entry point.
        Return FindAssociatedCommand(extName, "open")
    End Function

    Private Function FindAssociatedCommand(ByVal extName As String, _
        ByVal extra As String) As String

        ' A key with its own shell subkey is read directly; otherwise its default value names the
        ' file type to follow, as an extension key names its ProgID.
        If (ExistClassesRootKey(extName + "\shell")) Then
            Return GetShellCommandFromClassesRoot(extName, extra)
        End If

        Dim fileType As String = _
            GetDefaultValueFromClassesRoot(extName)
        If (fileType.Length() = 0) Then
            Return String.Empty
        End If

        Return GetShellCommandFromClassesRoot(fileType, extra)
    End Function

    Private Function ExistClassesRootKey(ByVal keyName As String) As Boolean
        Dim subKey As Microsoft.Win32.RegistryKey = _
            Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyName)
        If (subKey Is Nothing) Then
            Return False
        End If
        subKey.Close()
        Return True
    End Function

    Private Function GetDefaultValueFromClassesRoot( _
        ByVal keyName As String) As String

        Dim subKey As Microsoft.Win32.RegistryKey = _
            Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyName)
        If (subKey Is Nothing) Then
            Return String.Empty
        End If

        Dim defaultValue As String = _
            CType(subKey.GetValue(String.Empty, String.Empty), String)
        subKey.Close()
        Return defaultValue
    End Function

    Private Function GetShellCommandFromClassesRoot(ByVal fileType As String,
        ByVal extra As String) As String

        If (extra.Length() = 0) Then
            ' The shell key's default value names the default verb, and only its first
            ' comma-separated entry is used, e.g. "edit,open" gives "edit".
            extra = GetDefaultValueFromClassesRoot(fileType + "\shell").Split(","c)(0)
            If (extra.Length() = 0) Then
                extra = "open"
            End If
        End If

        Return GetDefaultValueFromClassesRoot( _
            String.Format("{0}\shell\{1}\command", fileType, extra))

    End Function
End Module
