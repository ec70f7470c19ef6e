' Keeps the set of open scanner COM ports in step with the hardware and reports connect,
' disconnect and received-data activity to the owning form. Each update runs on its own thread
' through UpdatePorts. The update searches the WMI Plug and Play entries with SearchScannerPorts,
' opens a Comport for each new match and, when forced, closes opened ports that are no longer
' found. Two lists, all opened ports and the connected subset, are changed only while
' syncCurrentPorts is held. Connect and disconnect notices are marshaled to the form's UI thread,
' while received data is marshaled only when its args ask for it.
Imports System.Threading
Imports System.Management
Imports System.Text.RegularExpressions
Imports InTheHand.Net.Sockets

Public Class ComportManager
#Region "Public event & methods"
    Public Event ReceivedEvent(ByVal sender As Object, ByVal e As ReceivedEventArgs)
    Public Event ConnectedEvent(ByVal sender As Object, ByVal e As ConnectedEventArgs)
    Public Event DisconnectedEvent(ByVal sender As Object, ByVal e As DisconnectedEventArgs)
    Public Enum PortType
        PORT_USB
        PORT_BLUETOOTH
    End Enum
    ''' <summary>
    ''' Tells the update thread what to do. A normal update only opens newly found ports, and a
    ''' forced one also closes ports the search no longer finds. A removal closes just the port
    ''' named in PortName, without searching. bForceUpdate wins over bRemove, so a forced removal
    ''' runs as a forced update and PortName is ignored.
    ''' </summary>
    Public Class UpdatePortParams
        ''' <summary>
        ''' Force update of valid scanner ports.
        ''' </summary>
        Public bForceUpdate As Boolean = False
        ''' <summary>
        ''' Remove specified port.
        ''' </summary>
        Public bRemove As Boolean
        ''' <summary>
        ''' If bRemove flag is true then this value will be removed from the array.
        ''' </summary>
        Public PortName As String
        Public Sub New(ByVal _bForceUpdate As Boolean, ByVal _bRemove As Boolean, ByVal _portName As String)
            bRemove = _bRemove
            bForceUpdate = _bForceUpdate
            PortName = _portName
        End Sub
    End Class
    ''' <summary>
    ''' One search result: the COM name, how the scanner is attached, and its descriptor and serial
    ''' number, each left empty when none could be read.
    ''' </summary>
    Private Class ScannerPort
        Public Port As String
        Public Type As PortType
        Public Descriptor As String
        Public SerialNumber As String
        Public Sub New(ByVal _port As String, ByVal _type As PortType, ByVal _descriptor As String, ByVal _serialNumber As String)
            Port = _port
            Type = _type
            Descriptor = _descriptor
            SerialNumber = _serialNumber
        End Sub
    End Class
    ''' <summary>
    ''' Pairs an opened Comport with the metadata of the search result it came from. For USB ports
    ''' the same instance goes into both lists, and entries are matched across lists by
    ''' Com.portName.
    ''' </summary>
    Public Class OpenedPort
        Public Com As Comport
        Public Type As PortType
        Public Descriptor As String
        Public SerialNumber As String
        Public Sub New(ByVal _com As Comport, ByVal _type As PortType, ByVal _descriptor As String, ByVal _serialNumber As String)
            Com = _com
            Type = _type
            Descriptor = _descriptor
            SerialNumber = _serialNumber
        End Sub
    End Class
    ''' <summary>
    ''' The form is kept only as the target of Invoke and BeginInvoke. The first update runs while
    ''' EnableUsb and EnableBluetooth still hold their False defaults, so SearchScannerPorts skips
    ''' every device and nothing opens until one of them is set True, which forces a new update.
    ''' </summary>
    Public Sub New(ByVal UserForm As Form)
        _UserForm = UserForm
        UpdatePorts(New UpdatePortParams(False, False, ""))
    End Sub
    ''' <summary>
    ''' Get the number of connected COM ports.
    ''' </summary>
    Public ReadOnly Property connectedPortCount As Integer
        Get
            Return CurrentConnectedComports.Count
        End Get
    End Property
    ''' <summary>
    ''' Get list of opened COM ports.
    ''' </summary>
    Public ReadOnly Property openedPorts As ArrayList
        Get
            ' Returns a shallow copy taken under the lock, so callers can enumerate it while
            ' update threads change the real list; the OpenedPort objects inside are shared.
            Dim opened As ArrayList
            SyncLock syncCurrentPorts
                opened = CType(CurrentOpenedComports.Clone, ArrayList)
            End SyncLock
            Return opened
        End Get
    End Property
    Public Property EnableUsb As Boolean
        Get
            Return _enableUsb
        End Get
        Set(value As Boolean)
            ' Work starts only on a real change. The forced update re-runs the search with the new
            ' setting, so turning USB off closes every opened USB port, because the search stops
            ' returning them, and raises DisconnectedEvent for each connected one.
            If _enableUsb <> value Then
                _enableUsb = value
                UpdatePorts(New UpdatePortParams(True, False, ""))
            End If
        End Set
    End Property
    Public Property EnableBluetooth As Boolean
        Get
            Return _enableBluetooth
        End Get
        Set(value As Boolean)
            ' Works the same way as EnableUsb: turning Bluetooth off closes opened Bluetooth ports
            ' once the forced search stops reporting them.
            If _enableBluetooth <> value Then
                _enableBluetooth = value
                UpdatePorts(New UpdatePortParams(True, False, ""))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Function resposible for discovery and detection of scanners.
    ''' </summary>
    Public Sub onDeviceChanged(ByRef m As Message)
        ' WParam carries the device-change code, and any other code is ignored. LParam is first
        ' read as the common header only, because the longer port layout is valid only when the
        ' header's device type equals DBT_DEVTYP_PORT.
        Dim ev As DevChangeEvent = m.WParam
        If ev = DevChangeEvent.DBT_DEVICEARRIVAL Or ev = DevChangeEvent.DBT_DEVICEREMOVECOMPLETE Then
            Dim hdr As DEV_BROADCAST_HDR = Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(DEV_BROADCAST_HDR))
            If hdr.dbcp_devicetype = DBT_DEVTYP_PORT Then
                Dim port As DEV_BROADCAST_PORT = Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(DEV_BROADCAST_PORT))
                Dim bRemove As Boolean = False
                If ev = DevChangeEvent.DBT_DEVICEREMOVECOMPLETE Then bRemove = True
                ' An arrival starts a normal update, which searches every device rather than only
                ' the named port. A removal skips the search and closes only the port named in the
                ' broadcast.
                UpdatePorts(New UpdatePortParams(False, bRemove, port.dbcp_name))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Added or remove detected COM ports.
    ''' </summary>
    Public Sub UpdatePorts(ByVal param As UpdatePortParams)
        ' Returns at once, so the caller never waits for WMI or Bluetooth discovery. Threads from
        ' overlapping calls queue on syncCurrentPorts and run one at a time, in whatever order
        ' they obtain the lock.
        Dim thdUpdate As New Threading.Thread(AddressOf UpdataThread)
        thdUpdate.Start(param)
    End Sub
    ' Thread function: discovery and detection of COM ports
    Private Sub UpdataThread(ByVal param As UpdatePortParams)
        ' The lock is held while events are raised; they are posted to the UI thread without
        ' waiting, since that thread may itself be waiting for the lock.
        SyncLock syncCurrentPorts
            ' True for a normal or a forced update; False only for a non-forced removal, which
            ' takes the Else branch.
            If Not param.bRemove Or param.bForceUpdate Then
                ' Serching scanner COM ports
                Dim SearchedPorts As ArrayList = SearchScannerPorts()
                Dim bScannerPort As Boolean
                ' Add to opened ports
                If SearchedPorts IsNot Nothing Then
                    For Each searched As ScannerPort In SearchedPorts
                        ' Check if port already opened
                        bScannerPort = False
                        ' Ports are identified by name alone, so a scanner already open under the
                        ' same COM name is left untouched and keeps its stored descriptor.
                        For Each opened As OpenedPort In CurrentOpenedComports
                            If searched.Port = opened.Com.portName Then
                                bScannerPort = True
                                Exit For
                            End If
                        Next
                        ' If scanner port isn't opend yet then open it
                        If Not bScannerPort Then
                            Try
                                ' Handlers are attached before Open, so events the port raises
                                ' from Open onward reach this class. An exception from
                                ' construction or Open skips only this scanner, and because the
                                ' port never entered the opened list, the next update tries it
                                ' again.
                                Dim com As New Comport(searched.Port, searched.Type)
                                ' For period data receving
                                AddHandler com._ReceivedEvent, AddressOf Comport_ReceivedEvent
                                ' For bluettooth connecting
                                AddHandler com._BTChangedEvent, AddressOf Comport_BTChangedEvent
                                com.Open()
                                Dim portOpen As New OpenedPort(com, searched.Type, searched.Descriptor, searched.SerialNumber)
                                CurrentOpenedComports.Add(portOpen)
                                ' If the opened port is USB, then it is connected
                                If searched.Type = PortType.PORT_USB Then
                                    CurrentConnectedComports.Add(portOpen)
                                    Dim connectedArgs As New ConnectedEventArgs
                                    ' Number is the connected count after adding, e.g. 1 for the
                                    ' first scanner and 2 for the second.
                                    connectedArgs.Number = CurrentConnectedComports.Count
                                    connectedArgs.Port = com
                                    connectedArgs.Description = searched.Descriptor
                                    connectedArgs.SerialNumber = searched.SerialNumber
                                    Comport_ConnectedEvent(connectedArgs)
                                End If
                            Catch ex As Exception
                                ' Something wrong
                            End Try
                        End If
                    Next
                    ' Remove disappeared ports
                    If param.bForceUpdate Then
                        Dim bRemoveScanner As Boolean
                        ' Walks backwards so that RemoveAt(idx) never shifts an entry that has not
                        ' been checked yet. bRemoveScanner is True when the opened port is still
                        ' in the new search, so only ports missing from it are closed.
                        For idx As Integer = CurrentOpenedComports.Count - 1 To 0 Step -1
                            Dim oldPort As OpenedPort = CurrentOpenedComports.Item(idx)
                            bRemoveScanner = False
                            For Each searched As ScannerPort In SearchedPorts
                                If searched.Port = oldPort.Com.portName Then
                                    bRemoveScanner = True
                                    Exit For
                                End If
                            Next
                            ' If scanner has been removed then also remove the opened port
                            If Not bRemoveScanner Then
                                ' Stop receiving event handler
                                RemoveHandler oldPort.Com._ReceivedEvent, AddressOf Comport_ReceivedEvent
                                RemoveHandler oldPort.Com._BTChangedEvent, AddressOf Comport_BTChangedEvent
                                ' A port found in the connected list is taken out of it, and
                                ' DisconnectedEvent is queued with the remaining count, e.g. 0
                                ' after the last scanner goes. A port that was only opened, such
                                ' as an unlinked Bluetooth one, is closed without any event.
                                For nPortIdx As Integer = CurrentConnectedComports.Count - 1 To 0 Step -1
                                    Dim nPortConnected As OpenedPort = CType(CurrentConnectedComports(nPortIdx), OpenedPort)
                                    If oldPort.Com.portName = nPortConnected.Com.portName Then
                                        CurrentConnectedComports.RemoveAt(nPortIdx)
                                        Dim disconnectedArgs As New DisconnectedEventArgs
                                        disconnectedArgs.Port = oldPort.Com
                                        disconnectedArgs.Number = CurrentConnectedComports.Count
                                        Comport_DisconnectedEvent(disconnectedArgs)
                                        Exit For
                                    End If
                                Next
                                ' The port is closed only after its disconnect notice has been
                                ' queued, and it is removed from the opened list last, so idx
                                ' still points at this entry.
                                oldPort.Com.Close()
                                CurrentOpenedComports.RemoveAt(idx)
                            End If
                        Next
                    End If
                End If
            Else
                ' Remove specified port
                For Each openPort As OpenedPort In CurrentOpenedComports
                    ' Ports are matched by name; if none matches, nothing happens. Exit For after
                    ' Remove is required because changing the list being enumerated would make the
                    ' next iteration throw.
                    If openPort.Com.portName = param.PortName Then
                        ' Handler is removed here instead of disconnecting so that
                        ' the data backup in Comport BT_sDataBackup is guaranteed to be completed.
                        RemoveHandler openPort.Com._ReceivedEvent, AddressOf Comport_ReceivedEvent
                        RemoveHandler openPort.Com._BTChangedEvent, AddressOf Comport_BTChangedEvent
                        For nPortIdx As Integer = CurrentConnectedComports.Count - 1 To 0 Step -1
                            Dim nPortConnected As OpenedPort = CType(CurrentConnectedComports(nPortIdx), OpenedPort)
                            If openPort.Com.portName = nPortConnected.Com.portName Then
                                CurrentConnectedComports.RemoveAt(nPortIdx)
                                Dim disconnectedArgs As New DisconnectedEventArgs
                                disconnectedArgs.Port = openPort.Com
                                disconnectedArgs.Number = CurrentConnectedComports.Count
                                Comport_DisconnectedEvent(disconnectedArgs)
                                Exit For
                            End If
                        Next
                        openPort.Com.Close()
                        CurrentOpenedComports.Remove(openPort)
                        Exit For
                    End If
                Next
            End If
        End SyncLock
    End Sub
#End Region
#Region "Const & Vars"
    Private _UserForm As Form
    ''' <summary>
    ''' Every OpenedPort that is currently open, in the order the ports were opened.
    ''' </summary>
    Private CurrentOpenedComports As New ArrayList
    ''' <summary>
    ''' Linked ports only: USB ports from the moment they open, and Bluetooth ports between a
    ''' connected notice and a disconnected notice. The Number in the event args is this list's
    ''' count.
    ''' </summary>
    Private CurrentConnectedComports As New ArrayList
    ''' <summary>
    ''' Guards both lists. It is taken by update threads and, on the UI thread, by
    ''' BTChangedEventInUiThread.
    ''' </summary>
    Private syncCurrentPorts As New Object
    Private _enableUsb As Boolean
    Private _enableBluetooth As Boolean
    ' USB
    Const MivanixVID As String = "VID_065A"
    ''' <summary>
    ''' A USB device counts as a scanner only if its first hardware ID contains the VID and PID
    ''' strings plus one of the two revision strings.
    ''' </summary>
    Const MivanixPID_2D As String = "PID_A002"
    Const OPH_5000Rev As String = "REV_5000" ' OPH-5000
    Const OPH_5000RevOld As String = "REV_0101" ' OPH-5000 Old firmware
    Private Enum DevChangeEvent As UInt32
        DBT_DEVICEARRIVAL = &H8000
        DBT_DEVICEREMOVECOMPLETE = &H8004
    End Enum
    ' Structure and API declarions:
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Private Structure DEV_BROADCAST_HDR
        Public dbcp_size As UInt32
        Public dbcp_devicetype As UInt32
        Public dbcp_reserved As UInt32
    End Structure
    Const DBT_DEVTYP_PORT As UInt32 = 3
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Private Structure DEV_BROADCAST_PORT
        Public dbcp_size As UInt32
        Public dbcp_devicetype As UInt32
        Public dbcp_reserved As UInt32
        ''' <summary>
        ''' The name is read from a fixed 8-character Unicode buffer stored inline in the structure,
        ''' so longer names are cut short.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)>
        Public dbcp_name As String
    End Structure
    ' GUID
    Const Ports_GUID As String = "{4d36e978-e325-11ce-bfc1-08002be10318}"
#End Region
#Region "Private functions"
    ''' <summary>
    ''' Lists the WMI Plug and Play entries whose ClassGuid equals Ports_GUID. USB matches take
    ''' their descriptor from the Win32DeviceMgmt COM list, and Bluetooth matches take theirs from a
    ''' Bluetooth inquiry. Any exception inside the Try, such as a USB entry with an empty
    ''' HardwareID array, makes the whole result Nothing instead of a partial list.
    ''' </summary>
    Private Function SearchScannerPorts() As ArrayList
        ' Fetch Windows device list
        Dim bWin7Bluetooth As Boolean = False
        ' Takes the first COM name in the display name, e.g. "USB Serial Device (COM7)" yields
        ' "COM7". Entries without one are skipped.
        Dim PortRegex As New Regex("(COM\d+)")
        Dim ScannerList As New ArrayList
        ' This call sits outside the Try, so a failure here reaches the caller instead of
        ' producing Nothing.
        Dim deviceList As ArrayList = Win32DeviceMgmt.GetAllCOMPorts()
        Try
            ' Get whole device list
            Dim deviceGlobal As New ManagementClass("Win32_PnPEntity")
            Dim devices As ManagementObjectCollection = deviceGlobal.GetInstances()
            For Each device As ManagementObject In devices
                Dim strClass As String = CStr(device.Item("ClassGuid"))
                If strClass IsNot Nothing AndAlso strClass.Equals(Ports_GUID, StringComparison.InvariantCultureIgnoreCase) Then
                    Dim PNPID As String = CStr(device.Item("DeviceID"))
                    Dim HardwareIDs As String() = CType(device.Item("HardwareID"), String())
                    Dim Port As String = ""
                    Dim Description As String = CStr(device.Item("Name"))
                    If Description IsNot Nothing Then
                        Dim m As Match = PortRegex.Match(Description)
                        If m.Success Then
                            Port = m.Value
                        End If
                    End If
                    ' Uses And rather than AndAlso, so every test runs; each test only compares
                    ' against Nothing or an empty string, so none of them can throw.
                    If Port <> "" And PNPID IsNot Nothing And HardwareIDs IsNot Nothing Then
                        ' If USB is disabled or the entry is not USB-enumerated, the Bluetooth
                        ' branch is tried instead.
                        If EnableUsb And PNPID.StartsWith("USB") Then
                            ' Check if device is a scanner
                            If HardwareIDs(0).Contains(MivanixVID) And HardwareIDs(0).Contains(MivanixPID_2D) And (HardwareIDs(0).Contains(OPH_5000Rev) Or HardwareIDs(0).Contains(OPH_5000RevOld)) Then
                                ' Get Description and Serial Number
                                Dim Descriptor As String = ""
                                Dim SerialNumber As String = ""
                                ' Get Descriptor
                                For Each ent In deviceList
                                    ' The descriptor comes from the COM list entry with the same
                                    ' name. The serial is the six characters after the
                                    ' 10-character prefix that StartsWith checks, so the prefix
                                    ' followed by 123456] gives 123456. With no matching entry
                                    ' both stay empty; without the prefix the descriptor is kept
                                    ' but the serial stays empty.
                                    Dim d As Win32DeviceMgmt.DeviceInfo = CType(ent, Win32DeviceMgmt.DeviceInfo)
                                    If d.name = Port Then
                                        Descriptor = d.bus_description
                                        If Not Descriptor.StartsWith("OPH-5000i[") Then Exit For
                                        SerialNumber = Descriptor.Substring(10, 6)
                                        Exit For
                                    End If
                                Next
                                ScannerList.Add(New ScannerPort(Port, PortType.PORT_USB, Descriptor, SerialNumber))
                            End If
                        ElseIf EnableBluetooth And PNPID.StartsWith("BTHENUM") AndAlso Not bWin7Bluetooth Then
                            ' Check if device is a scanner
                            Dim pnpParts As String() = PNPID.Split("&"c)
                            ' Matches when the fifth &-separated part of the device ID, up to its
                            ' first underscore, equals the twelve-zero string. AndAlso skips IDs
                            ' with fewer than five parts before any indexing happens.
                            If pnpParts.Length >= 5 AndAlso pnpParts(4).Split("_"c)(0) = "000000000000" Then
                                ' Get Descriptor and Serial Number
                                Dim Descriptor As String = ""
                                Dim SerialNumber As String = ""
                                Dim cli As New BluetoothClient
                                ' Every connected device overwrites Descriptor until a scanner is
                                ' found, so the first connected scanner wins.
                                Dim btInfoList() As BluetoothDeviceInfo = cli.DiscoverDevices(10, True, False, False)
                                cli.Dispose()
                                For Each d As BluetoothDeviceInfo In btInfoList
                                    If d.Connected Then
                                        Descriptor = d.DeviceName
                                        If Descriptor.StartsWith("OPH-5000i[") Then
                                            SerialNumber = Descriptor.Substring(10, 6)
                                            Exit For
                                        End If
                                    End If
                                Next
                                ScannerList.Add(New ScannerPort(Port, PortType.PORT_BLUETOOTH, Descriptor, SerialNumber))
                                ' Set after the first Bluetooth scanner is added, so later BTHENUM
                                ' entries are skipped and each search yields at most one Bluetooth
                                ' port.
                                bWin7Bluetooth = True
                            End If
                        End If
                    End If
                End If
            Next
            devices.Dispose()
            deviceGlobal.Dispose()
        Catch
            ' Callers can tell a failed search (Nothing) from an empty list, which means no
            ' scanners were found.
            ScannerList = Nothing
        End Try
        Return ScannerList
    End Function
#End Region
#Region "Comport events"
    Private Delegate Sub delegateReceivedEventInUiThread(e As ReceivedEventArgs)
    Private Sub Comport_ReceivedEvent(ByVal e As ReceivedEventArgs)
        ' When the args ask for it, Invoke runs the handlers on the UI thread and the calling
        ' thread waits for them to finish. Otherwise ReceivedEvent is raised on the thread that
        ' called this handler.
        If e.EventInUiThread Then
            _UserForm.Invoke(New delegateReceivedEventInUiThread(AddressOf ReceivedEventInUiThread), e)
        Else
            RaiseEvent ReceivedEvent(Me, e)
        End If
    End Sub
    Private Sub ReceivedEventInUiThread(e As ReceivedEventArgs)
        RaiseEvent ReceivedEvent(Me, e)
    End Sub
    Private Delegate Sub delegateConnectedEventInUiThread(e As ConnectedEventArgs)
    ''' <summary>
    ''' BeginInvoke only queues the call, so the update thread carries on without waiting for the UI
    ''' thread. The args object is read later, when the UI thread runs the delegate.
    ''' </summary>
    Private Sub Comport_ConnectedEvent(e As ConnectedEventArgs)
        ' This function must run in main thread
        _UserForm.BeginInvoke(New delegateConnectedEventInUiThread(AddressOf ConnectedEventInUiThread), e)
    End Sub
    Private Sub ConnectedEventInUiThread(e As ConnectedEventArgs)
        RaiseEvent ConnectedEvent(Me, e)
    End Sub
    Private Delegate Sub delegateBTChangedEventInUiThread(e As BTChangedEventArgs)
    ''' <summary>
    ''' Invoke blocks the caller until BTChangedEventInUiThread has updated the list and raised the
    ''' event on the UI thread.
    ''' </summary>
    Private Sub Comport_BTChangedEvent(e As BTChangedEventArgs)
        ' This function must run in main thread
        _UserForm.Invoke(New delegateBTChangedEventInUiThread(AddressOf BTChangedEventInUiThread), e)
    End Sub
    Private Sub BTChangedEventInUiThread(e As BTChangedEventArgs)
        ' Runs on the UI thread, yet takes the same lock as the update threads, so it waits
        ' whenever one of them is busy.
        SyncLock syncCurrentPorts
            If e.bConnected Then
                ' Update Description and Serial Number
                Dim scans As ArrayList = SearchScannerPorts()
                Dim Descriptor As String = ""
                Dim SerialNumber As String = ""
                ' There is no Exit For, so the last entry with this port name supplies the values. A
                ' failed search (Nothing) is taken as no entries and leaves both empty.
                For Each sc As ScannerPort In If(scans, New ArrayList)
                    If sc.Port = e.Port.portName Then
                        Descriptor = sc.Descriptor
                        SerialNumber = sc.SerialNumber
                    End If
                Next
                ' A new OpenedPort is created here, so for a Bluetooth port the two lists hold
                ' different objects, matched by portName. Number is the count after adding.
                Dim newPort As New OpenedPort(e.Port, e.Port.PortType, Descriptor, SerialNumber)
                CurrentConnectedComports.Add(newPort)
                Dim connectedArgs As New ConnectedEventArgs
                connectedArgs.Port = e.Port
                connectedArgs.Number = CurrentConnectedComports.Count
                connectedArgs.Description = Descriptor
                connectedArgs.SerialNumber = SerialNumber
                RaiseEvent ConnectedEvent(Me, connectedArgs)
            Else
                Dim disconnectedArgs As New DisconnectedEventArgs
                ' Removes the first connected entry with this name, if there is one.
                ' DisconnectedEvent is raised even when nothing matched, with Number set to the
                ' count left afterwards.
                For Each connected As OpenedPort In CurrentConnectedComports
                    If connected.Com.portName = e.Port.portName Then
                        CurrentConnectedComports.Remove(connected)
                        Exit For
                    End If
                Next
                disconnectedArgs.Port = e.Port
                disconnectedArgs.Number = CurrentConnectedComports.Count
                RaiseEvent DisconnectedEvent(Me, disconnectedArgs)
            End If
        End SyncLock
    End Sub
    Private Delegate Sub delegateDisconnectedEventInUiThread(e As DisconnectedEventArgs)
    ''' <summary>
    ''' Queued with BeginInvoke like Comport_ConnectedEvent, because it is called only from update
    ''' threads that hold the lock.
    ''' </summary>
    Private Sub Comport_DisconnectedEvent(e As DisconnectedEventArgs)
        ' See BTChangedEvent()
        _UserForm.BeginInvoke(New delegateDisconnectedEventInUiThread(AddressOf DisconnectedEventInUiThread), e)
    End Sub
    Private Sub DisconnectedEventInUiThread(e As DisconnectedEventArgs)
        RaiseEvent DisconnectedEvent(Me, e)
    End Sub
#End Region
End Class
