Imports System.IO
Imports Microsoft.Win32

Public Class AppLoadTests
    <Fact>
    Public Sub GetPathFromCommandDropsTheLastArgument()
        ' Only the trailing argument is dropped. A command with none comes back whole, and spaces
        ' within the path survive, as the third case shows.
        Assert.Equal("C:\Tools\AppLoad.exe", GetPathFromCommand("C:\Tools\AppLoad.exe %1"))
        Assert.Equal("C:\Tools\AppLoad.exe", GetPathFromCommand("C:\Tools\AppLoad.exe"))
        Assert.Equal("/opt/app loader/AppLoad.exe", GetPathFromCommand("/opt/app loader/AppLoad.exe ""%1"""))
    End Sub

    <Fact>
    Public Sub FindAssociatedCommandFollowsTheFileTypeOrTheExtensionsOwnShellKey()
        Try
            ' Two layouts are covered. In one, an extension's default value names a file type that
            ' holds shell\open\command; in the other, an extension has its own shell\open\command.
            ' An extension with neither gives "".
            Registry.ClassesRoot.CreateSubKey("standin_ext_a").SetValue("", "StandIn.TypeA")
            Registry.ClassesRoot.CreateSubKey("StandIn.TypeA\shell\open\command").SetValue("", "/usr/bin/a %1")
            Registry.ClassesRoot.CreateSubKey("standin_ext_b\shell\open\command").SetValue("", "/usr/bin/b %1")
            Assert.Equal("/usr/bin/a %1", FindAssociatedCommand("standin_ext_a"))
            Assert.Equal("/usr/bin/b %1", FindAssociatedCommand("standin_ext_b"))
            Assert.Equal("", FindAssociatedCommand("standin_ext_none"))
        Finally
            ' False keeps a missing key from throwing, so cleanup works after a partial setup.
            Registry.ClassesRoot.DeleteSubKeyTree("standin_ext_a", False)
            Registry.ClassesRoot.DeleteSubKeyTree("StandIn.TypeA", False)
            Registry.ClassesRoot.DeleteSubKeyTree("standin_ext_b", False)
        End Try
    End Sub

    <Fact>
    Public Sub AppLoadButtonUnticksUsbAndStartsTheAssociatedProgram()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim loader As String = Path.Combine(folder, "AppLoad.sh")
        Dim marker As String = Path.Combine(folder, "started")
        ' The loader only creates the marker, so its start can be observed; chmod makes it
        ' executable.
        File.WriteAllText(loader, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x " & loader).WaitForExit()
        ' Registers the script, with a %1 argument, as the open command of appload_auto_file.
        Registry.ClassesRoot.CreateSubKey("appload_auto_file\shell\open\command").SetValue("", loader & " %1")
        Try
            WithUsbScanner(Sub(frm, scanner)
                               Assert.True(frm.ButtonAppLoad.Visible)
                               frm.ButtonAppLoad.PerformClick()
                               Assert.False(frm.CB_Usb.Checked)
                               ' The click unticks USB at once, but the port close and the loader
                               ' start are awaited.
                               WaitFor(Function() scanner.Closed(), "USB port closed")
                               WaitFor(Function() File.Exists(marker), "the loader started")
                           End Sub)
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree("appload_auto_file", False)
            Directory.Delete(folder, True)
        End Try

        ' With the association removed, a new Form1 hides the button.
        Dim without As Form1 = ShowMain()
        Assert.False(without.ButtonAppLoad.Visible)
        without.Close()
    End Sub
End Class
