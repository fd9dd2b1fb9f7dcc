' Reads, sets and deletes the TcpAckFrequency DWORD under each TCP/IP interface key in
' HKEY_LOCAL_MACHINE, using the WMI StdRegProv object obtained at form load. CheckFix is the
' shared scan. It fills form fields with the interface-key list, the network-card list, the
' interface count, the count of interfaces whose value is 1, and the descriptions of matched
' cards. The check, install and remove handlers each call CheckFix before acting on those fields.
' Install and remove call it a second time after writing, to verify the result.
Option Explicit On

Public Class Form1

    Const HKEY_LOCAL_MACHINE = &H80000002

    Dim LeaFixReg 'WMI registry object
    ''' <summary>
    ''' Interface subkey names from the last CheckFix; the install and remove loops iterate this
    ''' list, so CheckFix must run before them.
    ''' </summary>
    Dim LeaFixAckKeys
    Dim LeaFixNicList
    ''' <summary>
    ''' Indexed by the enabled count at the moment of a match, so slot 1 holds the first enabled
    ''' interface's card; the checker reads from slot 1 upward.
    ''' </summary>
    Dim LeaFixNicDesc(99)
    Dim LeaFixInstalled
    Dim LeaFixCheckValue
    Dim LeaFixService
    Dim LeaFixDescValue
    Dim LeaFixMsg
    Dim LeaFixErrCheck
    Dim LeaFixStopCheck
    Dim LeaFixAckCount

    ''' <summary>
    ''' The ByRef parameters share names with the fields, and every caller passes those fields, so
    ''' the counts land in form state that the handlers read afterwards.
    ''' </summary>
    Sub CheckFix(ByRef LeaFixInstalled, ByRef LeaFixDescValue, ByRef LeaFixAckCount)
        On Error Resume Next
        ' EnumKey writes the subkey names into its last argument, replacing the field's previous
        ' contents.
        LeaFixReg.EnumKey(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\", LeaFixAckKeys)
        LeaFixReg.EnumKey(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\NetworkCards\", LeaFixNicList)
        LeaFixInstalled = 0
        LeaFixAckCount = 0
        ' Clearing the array keeps descriptions from an earlier scan from appearing after a value
        ' was removed.
        ReDim LeaFixNicDesc(99)
        For Each LeaFixAckAdapter In LeaFixAckKeys
            LeaFixCheckValue = 0
            ' Every interface key is counted here, even when its value is absent, so
            ' LeaFixAckCount is the total the install check compares against.
            LeaFixAckCount = LeaFixAckCount + 1
            LeaFixErrCheck = LeaFixReg.GetDWORDValue(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & LeaFixAckAdapter, "TcpAckFrequency", LeaFixCheckValue)
            ' GetDWORDValue returns 0 on success; for keys A (value 1) and B (no value) the scan
            ' ends with AckCount 2 and Installed 1, and B is not matched against cards.
            If LeaFixErrCheck = 0 Then
                If LeaFixCheckValue = 1 Then
                    LeaFixInstalled = LeaFixInstalled + 1
                End If
                For Each LeaFixCardAdapter In LeaFixNicList
                    LeaFixReg.GetStringValue(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\NetworkCards\" & LeaFixCardAdapter, "ServiceName", LeaFixService)
                    ' A NetworkCards entry belongs to an interface when its ServiceName equals the
                    ' interface subkey name.
                    If LeaFixService = LeaFixAckAdapter Then
                        LeaFixErrCheck = LeaFixReg.GetDWORDValue(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & LeaFixAckAdapter, "TcpAckFrequency", LeaFixCheckValue)
                        If LeaFixCheckValue = 1 Then
                            LeaFixReg.GetStringValue(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\NetworkCards\" & LeaFixCardAdapter, "Description", LeaFixDescValue)
                            ' LeaFixInstalled was just incremented for this interface, so the
                            ' description goes into the slot numbered by its position among
                            ' enabled interfaces.
                            LeaFixNicDesc(LeaFixInstalled) = LeaFixDescValue & vbNewLine
                        End If
                    End If
                Next
            End If
        Next
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The moniker binds to the StdRegProv class in the root\default namespace; failure
            ' leaves the form unusable, so it closes.
            LeaFixReg = GetObject("winmgmts:root/default:StdRegProv")
        Catch ex As Exception
            MsgBox("TalneRex is unable to access WMI on your computer.  This is normally caused by a corrupt WMI repository.  Please read the top of the FAQ on the download page for more details.", MsgBoxStyle.Exclamation)
            Close()
        End Try
    End Sub

    Private Sub LeaFixCheckerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaFixCheckerButton.Click
        CheckFix(LeaFixInstalled, LeaFixDescValue, LeaFixAckCount)
        If LeaFixInstalled = 0 Then
            LeaFixMsg = "TalneRex is not installed on any network interfaces."
        Else
            LeaFixMsg = "TalneRex is installed on " & LeaFixInstalled & " network "
            If LeaFixInstalled = 1 Then
                LeaFixMsg = LeaFixMsg & "interface." & vbNewLine
            Else
                LeaFixMsg = LeaFixMsg & "interfaces." & vbNewLine
            End If
            For LeaFixNicCount As Integer = 1 To LeaFixInstalled
                ' Slots with no description, such as an enabled interface with no matching card,
                ' are normalised to a bare newline and left out of the listing.
                If LeaFixNicDesc(LeaFixNicCount) = "" Or _
                    LeaFixNicDesc(LeaFixNicCount) = vbNewLine Then _
                LeaFixNicDesc(LeaFixNicCount) = vbNewLine
                If LeaFixNicDesc(LeaFixNicCount) <> vbNewLine Then _
                LeaFixMsg = LeaFixMsg & vbNewLine & LeaFixNicDesc(LeaFixNicCount)
            Next
        End If
        LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Information, "TalneRex")
    End Sub

    Private Sub LeaFixInstallButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaFixInstallButton.Click
        CheckFix(LeaFixInstalled, LeaFixDescValue, LeaFixAckCount)
        ' Equal counts mean every interface already reads 1; with no interface keys at all, 0
        ' equals 0 and this branch is also taken.
        If LeaFixInstalled = LeaFixAckCount Then
            LeaFixMsg = "TalneRex is already installed on this computer."
            LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Exclamation, "TalneRex")
        Else
            For Each LeaFixAckAdapter In LeaFixAckKeys
                ' Writes 1 to every interface key, including those already set.
                LeaFixErrCheck = LeaFixReg.SetDWORDValue(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & LeaFixAckAdapter, "TcpAckFrequency", 1)
            Next
            ' The rescan is the verification: any interface whose value did not become 1 leaves
            ' the counts unequal and selects the failure message.
            CheckFix(LeaFixInstalled, LeaFixDescValue, LeaFixAckCount)
            If LeaFixInstalled = LeaFixAckCount Then
                LeaFixMsg = "TalneRex has been installed successfully." & vbNewLine & vbNewLine & "You must restart your computer for the changes to take effect." & vbNewLine & "Alternatively, you can disable and re-enable your network card."
                LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Information, "TalneRex")
            Else
                LeaFixMsg = "TalneRex could not be installed.  Please ensure that your Windows account has Administrator rights." & vbNewLine & vbNewLine & "If you are using Windows Vista or Windows 7 and your computer has User Account Control enabled, you need to rerun this application by right-clicking it and choosing Run as Administrator (your user account will still need to have Administrator rights)."
                LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Exclamation, "TalneRex")
            End If
        End If
    End Sub

    Private Sub LeaFixRemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaFixRemoveButton.Click
        CheckFix(LeaFixInstalled, LeaFixDescValue, LeaFixAckCount)
        ' Removal proceeds when at least one interface reads 1.
        If LeaFixInstalled = 0 Then
            LeaFixMsg = "TalneRex is not installed on this computer."
            LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Exclamation, "TalneRex")
        Else
            For Each LeaFixAckAdapter In LeaFixAckKeys
                ' The value is deleted from every interface key, whatever it currently holds.
                LeaFixErrCheck = LeaFixReg.DeleteValue(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & LeaFixAckAdapter, "TcpAckFrequency")
            Next
            CheckFix(LeaFixInstalled, LeaFixDescValue, LeaFixAckCount)
            ' Success requires that no interface reads 1 after the deletes.
            If LeaFixInstalled = 0 Then
                LeaFixMsg = "TalneRex has been removed successfully." & vbNewLine & vbNewLine & "You must restart your computer for the changes to take effect." & vbNewLine & "Alternatively, you can disable and re-enable your network card."
                LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Information, "TalneRex")
            Else
                LeaFixMsg = "TalneRex could not be removed.  Please ensure that your Windows account has Administrator rights." & vbNewLine & vbNewLine & "If you are using Windows Vista or Windows 7 and your computer has User Account Control enabled, you need to rerun this application by right-clicking it and choosing Run as Administrator (your user account will still need to have Administrator rights)."
                LeaFixMsg = MsgBox(LeaFixMsg, MsgBoxStyle.Exclamation, "TalneRex")
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Hands the address to the shell, which opens it with the default handler.
        System.Diagnostics.Process.Start("http://www.draderen.com")
    End Sub
End Class
