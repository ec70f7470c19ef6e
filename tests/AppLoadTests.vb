Imports Microsoft.Win32

Public Class AppLoadTests
    <Fact>
    Public Sub GetPathFromCommandDropsTheLastArgument()
        Assert.Equal("C:\Tools\AppLoad.exe", GetPathFromCommand("C:\Tools\AppLoad.exe %1"))
        Assert.Equal("/opt/app loader/AppLoad.exe", GetPathFromCommand("/opt/app loader/AppLoad.exe ""%1"""))
    End Sub

    <Fact>
    Public Sub FindAssociatedCommandFollowsTheFileTypeOrTheExtensionsOwnShellKey()
        Try
            Registry.ClassesRoot.CreateSubKey("standin_ext_a").SetValue("", "StandIn.TypeA")
            Registry.ClassesRoot.CreateSubKey("StandIn.TypeA\shell\open\command").SetValue("", "/usr/bin/a %1")
            Registry.ClassesRoot.CreateSubKey("standin_ext_b\shell\open\command").SetValue("", "/usr/bin/b %1")
            Assert.Equal("/usr/bin/a %1", FindAssociatedCommand("standin_ext_a"))
            Assert.Equal("/usr/bin/b %1", FindAssociatedCommand("standin_ext_b"))
            Assert.Equal("", FindAssociatedCommand("standin_ext_none"))
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree("standin_ext_a", False)
            Registry.ClassesRoot.DeleteSubKeyTree("StandIn.TypeA", False)
            Registry.ClassesRoot.DeleteSubKeyTree("standin_ext_b", False)
        End Try
    End Sub
End Class
