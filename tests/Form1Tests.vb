''' <summary>
''' Drives Form1 through its buttons against a Mono file registry copied from a seed, then checks
''' the message box text and the TcpAckFrequency value under each interface key. CopySeed runs once
''' and must set MONO_REGISTRY_PATH before anything reads the registry. Before each test ShowForm1
''' clears TcpAckFrequency and shows a new Form1, and CloseForm1 closes it afterwards. Click presses
''' a named button through MessageShownBy, which reads and closes the modal box the click raises.
''' InterfaceKeys, AckFrequencies and SetAckFrequency use the registry directly, so tests set up and
''' check state without the form.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' The trailing backslash lets callers append an interface key name directly.
    ''' </summary>
    Const Interfaces = "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\"

    Dim LeaFixForm As Form1

    ''' <summary>
    ''' Mono reads MONO_REGISTRY_PATH once, so the whole run works on one fresh copy of the seed.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub CopySeed()
        ' A random folder under the temp path gives each run its own copy, so writes never reach
        ' the seed.
        Dim LeaFixRegistry = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        ' The seed is found four folders up from the test output directory.
        FileIO.FileSystem.CopyDirectory(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../stubs/registry"), LeaFixRegistry)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", LeaFixRegistry)
    End Sub

    ''' <summary>
    ''' Mono keeps keys in memory once read, so each test puts back the seed's state, in which no
    ''' interface has TcpAckFrequency, then shows Form1 so that its Load binds StdRegProv.
    ''' </summary>
    <SetUp>
    Public Sub ShowForm1()
        For Each LeaFixAckAdapter In InterfaceKeys()
            ' Passing Nothing deletes the value, and DeleteValue with False does not throw when it
            ' is already absent.
            SetAckFrequency(LeaFixAckAdapter, Nothing)
        Next
        LeaFixForm = New Form1
        ' Loading the form must raise no message box; MessageShownBy returns Nothing when none
        ' appeared.
        Assert.That(MessageShownBy(AddressOf LeaFixForm.Show), Iz.Null)
    End Sub

    <TearDown>
    Public Sub CloseForm1()
        LeaFixForm.Close()
    End Sub

    <Test>
    Public Sub Start_OpensForm1WithItsButtons()
        ' The program's own Main opens the only form left open, which the timer reads and closes.
        LeaFixForm.Close()
        Dim LeaFixTitle = ""
        Dim LeaFixButtons As New List(Of String)
        Dim LeaFixCloser As New Timer With {.Interval = 50}
        AddHandler LeaFixCloser.Tick, Sub()
                                          For Each LeaFixOpen As Form In Application.OpenForms
                                              ' Stopping first keeps a later tick from handling
                                              ' another form.
                                              LeaFixCloser.Stop()
                                              LeaFixTitle = LeaFixOpen.Text
                                              For Each LeaFixControl As Control In LeaFixOpen.Controls
                                                  If TypeOf LeaFixControl Is Button Then LeaFixButtons.Add(LeaFixControl.Text)
                                              Next
                                              LeaFixOpen.Close()
                                              ' Leaves the loop at once, since closing the form
                                              ' changes Application.OpenForms.
                                              Exit For
                                          Next
                                      End Sub
        LeaFixCloser.Start()
        ' The timer is already running, because this call does not return while the program's form
        ' stays open.
        GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        Assert.That(LeaFixTitle, Iz.EqualTo("TalneRex"))
        Assert.That(LeaFixButtons, Iz.EquivalentTo({"Install", "Remove", "Checker", "Draderen.com"}))
    End Sub

    <Test>
    Public Sub Checker_CountsTheInterfacesAndNamesTheirCards()
        Assert.That(Click("LeaFixCheckerButton"), Iz.EqualTo("TalneRex is not installed on any network interfaces."))
        Click("LeaFixInstallButton")
        ' EquivalentTo ignores the order of the lines.
        Assert.That(Lines(Click("LeaFixCheckerButton")), Iz.EquivalentTo({"TalneRex is installed on 3 network interfaces.", "Sample Gigabit Ethernet Adapter", "Sample Wireless Network Adapter"}))
    End Sub

    <Test>
    Public Sub Checker_OneInterfaceIsSingular()
        ' Only one key has the value, so the message must use the singular "interface".
        SetAckFrequency("{c51d8a7e-2b64-4f09-83ad-e07f6b1c2d95}", 1)
        Assert.That(Lines(Click("LeaFixCheckerButton")), Iz.EqualTo({"TalneRex is installed on 1 network interface.", "Sample Wireless Network Adapter"}))
    End Sub

    <Test>
    Public Sub Install_SetsEveryInterfaceOnce()
        Assert.That(Click("LeaFixInstallButton"), Does.StartWith("TalneRex has been installed successfully."))
        ' One entry per key, in InterfaceKeys order; each must equal 1.
        Assert.That(AckFrequencies(), Iz.EqualTo({1, 1, 1}))
        ' A second install finds every interface already set and reports that instead.
        Assert.That(Click("LeaFixInstallButton"), Iz.EqualTo("TalneRex is already installed on this computer."))
    End Sub

    <Test>
    Public Sub Install_WritesAllWhereOnlySomeHaveIt()
        ' One interface already has the value, yet install still succeeds and writes the other
        ' two.
        SetAckFrequency("{7c94e0b2-15d3-4a6f-b802-9d1e3f5a6c48}", 1)
        Assert.That(Click("LeaFixInstallButton"), Does.StartWith("TalneRex has been installed successfully."))
        Assert.That(AckFrequencies(), Iz.EqualTo({1, 1, 1}))
    End Sub

    <Test>
    Public Sub Remove_DeletesFromEveryInterfaceOnce()
        Click("LeaFixInstallButton")
        Assert.That(Click("LeaFixRemoveButton"), Does.StartWith("TalneRex has been removed successfully."))
        ' Registry.GetValue returns its default, Nothing, once the value is gone.
        Assert.That(AckFrequencies(), Iz.EqualTo({Nothing, Nothing, Nothing}))
        Assert.That(Click("LeaFixRemoveButton"), Iz.EqualTo("TalneRex is not installed on this computer."))
    End Sub

    Function Click(ByVal LeaFixButton As String) As String
        ' The button is looked up by its Name in the form's Controls.
        Return MessageShownBy(AddressOf CType(LeaFixForm.Controls(LeaFixButton), Button).PerformClick)
    End Function

    ''' <summary>
    ''' MsgBox is modal: a timer started before the action reads the message box that it shows
    ''' (Mono's MessageBoxForm keeps the text in msgbox_text) and closes it.
    ''' </summary>
    Function MessageShownBy(ByVal LeaFixAction As Action) As String
        ' Stays Nothing when no message box opens before the action returns.
        Dim LeaFixText = Nothing
        Dim LeaFixCloser As New Timer With {.Interval = 50}
        AddHandler LeaFixCloser.Tick, Sub()
                                          For Each LeaFixBox As Form In Application.OpenForms
                                              If LeaFixBox.GetType().Name = "MessageBoxForm" Then
                                                  LeaFixText = LeaFixBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(LeaFixBox)
                                                  LeaFixBox.Close()
                                                  Exit For
                                              End If
                                          Next
                                      End Sub
        LeaFixCloser.Start()
        ' While the modal box is open, its message loop lets the timer tick; disposing afterwards
        ' stops the timer.
        LeaFixAction()
        LeaFixCloser.Dispose()
        Return LeaFixText
    End Function

    Function Lines(ByVal LeaFixMsg As String) As String()
        ' Splitting on vbNewLine and dropping empty entries means blank lines in the message are
        ' not counted.
        Return LeaFixMsg.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Function InterfaceKeys() As String()
        Using LeaFixKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Interfaces)
            Return LeaFixKey.GetSubKeyNames()
        End Using
    End Function

    Function AckFrequencies() As Object()
        Return InterfaceKeys().Select(Function(LeaFixAckAdapter) Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\" & Interfaces & LeaFixAckAdapter, "TcpAckFrequency", Nothing)).ToArray()
    End Function

    Sub SetAckFrequency(ByVal LeaFixAckAdapter As String, ByVal LeaFixValue As Object)
        Using LeaFixKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Interfaces & LeaFixAckAdapter, True)
            If LeaFixValue Is Nothing Then LeaFixKey.DeleteValue("TcpAckFrequency", False) Else LeaFixKey.SetValue("TcpAckFrequency", LeaFixValue)
        End Using
    End Sub
End Class
