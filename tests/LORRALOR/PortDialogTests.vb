Imports System.IO
Imports System.Reflection
Imports Xunit
Imports LORRALOR

''' <summary>
''' Drives the program's port-selection dialog end to end. Each test builds the main window and the
''' dialog in the order the application makes them, queues the user's steps on Windows Forms timers,
''' and then calls Show; the timers tick inside the dialog's wait, and the asserts after Show check
''' what the start left behind. The constructor gives every test a new current folder holding a COM1
''' file and resets the module fields the program shares. Dispose undoes all of this. Those fields,
''' the current folder and the COM&lt;n&gt; files are process-wide, so this collection, which the
''' settings-editor tests also join, turns off parallel runs.
''' </summary>
<CollectionDefinition("PortDialog", DisableParallelization:=True)>
Public Class PortDialogCollection
End Class

''' <summary>
''' Jobs: the program started as My.Application starts it (main window, then the port
''' dialog), each test in its own run folder (the current folder, where the COM&lt;n&gt; links are and
''' "..\LastPortConfig.txt" is kept) with the controller stand-in behind a pty. The user's steps
''' run from a timer in the dialog's wait loop. No path here reaches a message box.
''' </summary>
<Collection("PortDialog")>
Public Class PortDialogTests
    Implements IDisposable

    ''' <summary>
    ''' Relative to the run folder, so the file lands one level up, inside the unique temp folder.
    ''' Dispose deletes that parent, which takes the file with it.
    ''' </summary>
    Private Const cSaved As String = "..\LastPortConfig.txt"
    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' The run folder is "bin" under a folder with a GUID name, so every test has a parent folder
    ''' of its own for "..\" files and no test sees another's leftovers.
    ''' </summary>
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "lorralor" & Guid.NewGuid().ToString("N"), "bin")
    ''' <summary>
    ''' A one-shot timer: after 60 s it ends the whole process with exit code 3. A dialog that never
    ''' closes therefore cannot hang the run. Dispose cancels it first.
    ''' </summary>
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 60000, Threading.Timeout.Infinite)
    ''' <summary>
    ''' Holds every timer OnDialog starts, so Dispose can stop any whose step never ran, for example
    ''' when the dialog never became visible.
    ''' </summary>
    Private ReadOnly mTimers As New List(Of Timer)

    Public Sub New()
        Directory.CreateDirectory(mRun)
        ' The COM<n> links and the files the program reads and writes are all relative paths, so
        ' they resolve inside this test's folder.
        Environment.CurrentDirectory = mRun
        ' The File.WriteAllText line just below creates COM1 as an empty file.
        File.WriteAllText("COM1", "")   ' a serial port nobody answers on: the port list is never empty
        Appldir = mRun
        ' These module fields outlive each test, and a test may have changed them. Every test
        ' starts from these values; MasterForm_Flag False means the main window has not yet
        ' finished starting.
        MasterForm_Flag = False : F_SEL_RS485Address = Nothing : iFirstRS485Address = 999
        iBaudRateCur = 115200 : sShortPortName_defined_Flag = False : gsAddressScanString = ""
        Flag_UserStoppedAddressScanning = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Cancelled first, so it cannot end the process while the cleanup below is still running.
        mWatchdog.Dispose()
        mTimers.ForEach(Sub(t) t.Dispose())
        MasterForm_Flag = True   ' closing the dialog now must not end the test run
        ' The serial port is module state and outlives the forms, so it is closed on its own
        ' before the windows go.
        If m_CommPort IsNot Nothing Then m_CommPort.Close()
        If F_SEL_PRT IsNot Nothing Then F_SEL_PRT.Dispose()
        If F_SEL_RS485Address IsNot Nothing Then F_SEL_RS485Address.Dispose()
        If Master_M_Form IsNot Nothing Then Master_M_Form.Dispose()
        ' Restored before the delete, so neither the delete nor later tests run from inside a
        ' removed folder.
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>The objects in the order OnCreateMainForm makes them; Show runs the start.</summary>
    Friend Shared Function NewProgram() As FrmDataLogger
        ' Both go into module fields. The program's code and the tests' timer steps reach the
        ' windows only through these fields.
        Master_M_Form = New FrmDataLogger
        F_SEL_PRT = New frmInitLCICPort
        Return Master_M_Form
    End Function

    ''' <summary>The user's step, done once the port dialog is on the screen (and ready holds).</summary>
    Private Sub OnDialog(ByVal act As Action, Optional ByVal ready As Func(Of Boolean) = Nothing)
        ' A Windows Forms timer ticks on the UI thread and only while messages are pumped. Show
        ' does not return until the start is over, so the step runs inside the dialog's wait loop.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The step waits on each 200 ms tick until the dialog exists and is
                               ' visible. ready is tested only after that; in the test that picks
                               ' a refused port, ready is gSelectedPort = -1, so the second step
                               ' waits for the dialog to ask again.
                               If F_SEL_PRT Is Nothing OrElse Not F_SEL_PRT.Visible OrElse Not (ready Is Nothing OrElse ready()) Then Exit Sub
                               ' Stopped before act. If act opens a nested loop, such as a message
                               ' box, this tick cannot fire again and repeat the step.
                               t.Stop()
                               act()
                           End Sub
        ' Kept so Dispose can release the timer even if the step never ran.
        mTimers.Add(t)
        t.Start()
    End Sub

    Private Shared Sub Highlight(ByVal sPort As String)
        ' FindStringExact returns -1 for a name that is not listed. That clears the selection
        ' rather than throwing.
        F_SEL_PRT.Port_LIST.SelectedIndex = F_SEL_PRT.Port_LIST.FindStringExact(sPort)
    End Sub

    ''' <summary>A mouse click on a row as Mono's list gives it: the list's Click, then the highlight's events.</summary>
    Private Shared Sub ClickRow(ByVal sPort As String)
        ' OnClick is protected on Control, so it is reached through reflection. This raises the
        ' list's Click before the selection changes, which is the order the summary describes.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F_SEL_PRT.Port_LIST, {EventArgs.Empty})
        Highlight(sPort)
    End Sub

    ''' <summary>Makes COM&lt;n&gt; a serial port that is not USB ("Communications Port").</summary>
    Private Shared Sub AsSciPort(ByVal n As Integer)
        ' readlink COM<n> gives the link's current target, and ln -sfn swaps the link for one that
        ' points at the same device through /proc/self/root. WaitForExit makes sure the new link
        ' exists before the dialog lists the ports.
        Process.Start("sh", "-c ""ln -sfn /proc/self/root$(readlink COM" & n & ") COM" & n & """").WaitForExit()
    End Sub

    Friend Shared Sub SaveConfig(ByVal sPort As String, ByVal iBaud As Integer)
        ' Writes the four-line saved layout with CRLF endings: a header, the port's full name, an
        ' end marker and the start baud rate. Job1 and Job4 compare their lines against it.
        File.WriteAllText(cSaved, "LastPortsConfigLCIC-WIM" & vbCrLf & sPort & vbCrLf & "EndLastPortsNumberConfig" & vbCrLf & "RS485StartBaudrate:" & iBaud & vbCrLf)
    End Sub

    <Fact>
    Public Sub Job1_one_click_commits_the_port_and_the_program_goes_on()
        ' The link serves COM3, and the dialog lists it as "USB Serial Port (COM3)". Dispose at
        ' the end of Using comes before the saved-file check below.
        Using link As New ControllerLink(3)
            ' Queued before Show. Show does not return until the start is over, so anything set up
            ' after it would come too late.
            OnDialog(Sub() ClickRow("USB Serial Port (COM3)"))
            Dim master As FrmDataLogger = NewProgram()
            master.Show()
            Assert.True(MasterForm_Flag)
            Assert.Equal(3, master.m_LCICPort)
            Assert.StartsWith("LCIC-4CH-V3.", master.sCard_version)
            ' The dialog is disposed once a port is committed. F_SEL_PRT still holds the dead
            ' instance, and Dispose disposing it again does no harm.
            Assert.True(F_SEL_PRT.IsDisposed)
            Assert.Null(F_SEL_RS485Address)   ' a USB port: no address scan
        End Using
        ' Job 2: the port is remembered
        Assert.Equal({"LastPortsConfigLCIC-WIM", "USB Serial Port (COM3)", "EndLastPortsNumberConfig", "RS485StartBaudrate:115200"}, File.ReadAllLines(cSaved))
    End Sub

    <Fact>
    Public Sub Job1_highlight_and_Start_and_Job4_fast_start_off_is_kept()
        Using link As New ControllerLink(3)
            OnDialog(Sub()
                         ' Fast start is turned off before Start. The text file checked after the
                         ' Using, and a fresh dialog reading it, show that the choice survives the
                         ' run.
                         F_SEL_PRT.ChkFast_Start_Selected_Port.Checked = False
                         Highlight("USB Serial Port (COM3)")
                         F_SEL_PRT.btnStart.PerformClick()
                     End Sub)
            NewProgram().Show()
            Assert.Equal(3, Master_M_Form.m_LCICPort)
        End Using
        Assert.Equal("Fast_start_param: False", File.ReadAllText("Fast_start_param.txt").Trim())
        ' A new dialog instance that never goes through the start. It proves the checkbox state
        ' comes from Fast_start_param.txt in the run folder.
        Using dlg As New frmInitLCICPort
            dlg.Read_Fast_start_param()
            Assert.False(dlg.ChkFast_Start_Selected_Port.Checked)
        End Using
    End Sub

    ''' <summary>A port the main window refuses as no LCIC-4CH leaves the list, and the next click is tried.</summary>
    <Fact>
    Public Sub Job1_after_a_port_that_is_no_LCIC_4CH_the_next_pick_is_tried()
        Dim sListed As String = ""
        ' socat makes a pty linked as COM4 and runs cat behind it, so the port echoes whatever it
        ' is sent. It answers, but never with the reply of an LCIC-4CH.
        Dim info As New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM4 EXEC:cat") With {.UseShellExecute = False}
        Using other As Process = Process.Start(info), link As New ControllerLink(3)
            ' socat creates the link asynchronously. The test waits for it, so the dialog's port
            ' list includes COM4.
            While Not File.Exists("COM4")
                Threading.Thread.Sleep(50)
            End While
            OnDialog(Sub()
                         ClickRow("USB Serial Port (COM4)")
                         ' Queued from within the first step, after the refused pick. It waits for
                         ' gSelectedPort = -1, which is the dialog asking again, then records the
                         ' list and picks COM3.
                         OnDialog(Sub()
                                      ' The expected value asserted after the Using shows COM4 has
                                      ' left the list while COM1 and COM3 remain.
                                      sListed = String.Join("|", F_SEL_PRT.Port_LIST.Items.Cast(Of String)())
                                      ClickRow("USB Serial Port (COM3)")
                                  End Sub, Function() gSelectedPort = -1)   ' asked again
                     End Sub)
            Dim master As FrmDataLogger = NewProgram()
            ' Answer presses OK on the refusal box that comes up while Show runs the start, and
            ' returns the box's text for the comparison.
            Assert.Equal("This port is not connected to LCIC-4CH." & vbCr & "Select, please, another port", TorlatoJobTests.Answer("OK", AddressOf master.Show))
            Assert.Equal(3, master.m_LCICPort)
            ' Disposing a Process object does not end the process, so socat is killed here, before
            ' the Using ends.
            Process.Start("kill", other.Id.ToString()).WaitForExit()
        End Using
        Assert.Equal("Communications Port (COM1)|USB Serial Port (COM3)", sListed)
    End Sub

    <Fact>
    Public Sub Job2_the_remembered_port_is_used_without_asking()
        Dim asked As Boolean
        Using link As New ControllerLink(3)
            SaveConfig("USB Serial Port (COM3)", 115200)
            Dim master As FrmDataLogger = NewProgram()
            ' Load only fires if the dialog is shown. asked stays False when the remembered port
            ' is used directly.
            AddHandler F_SEL_PRT.Load, Sub() asked = True
            master.Show()
            Assert.Equal(3, master.m_LCICPort)
        End Using
        Assert.False(asked)
        Assert.True(MasterForm_Flag)
    End Sub

    <Fact>
    Public Sub Job3_unplug_and_replug_finds_the_controller()
        ' The link is made only inside the step, after the first button press, so COM3 appears the
        ' way a plugged-in controller would.
        Dim link As ControllerLink = Nothing
        Dim sCaptions As String = ""
        OnDialog(Sub()
                     ' With manual selection off, btnUserAction runs the unplug-then-replug steps.
                     ' The captions are recorded before and after its first press.
                     F_SEL_PRT.chkManualPortSelection.Checked = False
                     sCaptions = F_SEL_PRT.btnUserAction.Text
                     F_SEL_PRT.btnUserAction.PerformClick()
                     sCaptions &= "/" & F_SEL_PRT.btnUserAction.Text
                     link = New ControllerLink(3)
                     F_SEL_PRT.btnUserAction.PerformClick()
                 End Sub)
        NewProgram().Show()
        ' The link is not under Using because it is created inside the step. It is disposed here
        ' once the start is over.
        link.Dispose()
        Assert.Equal("Click when disconnected/Click when connected", sCaptions)
        Assert.Equal(3, Master_M_Form.m_LCICPort)
        Assert.Equal("USB port COM3", sShortPortName)
    End Sub

    <Fact>
    Public Sub Job4_baud_rate_from_the_menu_for_an_SCI_port()
        Dim bMenuOn As Boolean = True
        Using link As New ControllerLink(5)
            ' Run after the link exists, because it rewrites the COM5 link that the link created.
            AsSciPort(5)
            OnDialog(Sub()
                         ' The rate is chosen before Start. bMenuOn is read after Start to show
                         ' that the Tools menu is disabled once a port is committed.
                         F_SEL_PRT.MenuBR38400.PerformClick()
                         F_SEL_PRT.ChkFast_Start_Selected_Port.Checked = False
                         Highlight("Communications Port (COM5)")
                         F_SEL_PRT.btnStart.PerformClick()
                         bMenuOn = F_SEL_PRT.MenuTools.Enabled
                     End Sub)
            NewProgram().Show()
            Assert.Equal(5, Master_M_Form.m_LCICPort)
        End Using
        Assert.False(bMenuOn)
        Assert.Equal(38400, iBaudRateCur)
        ' The rate chosen from the menu becomes the fourth line of the saved file.
        Assert.Equal("RS485StartBaudrate:38400", File.ReadAllLines(cSaved)(3))
    End Sub

    <Fact>
    Public Sub Job5_a_port_that_is_no_LCIC_4CH_leads_to_another_port()
        Dim info As New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM4 EXEC:cat") With {.UseShellExecute = False}
        Using other As Process = Process.Start(info), link As New ControllerLink(3)
            While Not File.Exists("COM4")
                Threading.Thread.Sleep(50)
            End While
            ' The remembered port is the echoing COM4, which fails. The dialog then asks, the
            ' user's step picks COM3, and COM3 replaces COM4 in the saved file.
            SaveConfig("USB Serial Port (COM4)", 115200)
            OnDialog(Sub() ClickRow("USB Serial Port (COM3)"))
            Dim master As FrmDataLogger = NewProgram()
            master.Show()
            Assert.Equal(3, master.m_LCICPort)
            ' Is_LCIC_Port is called straight after the start: false both for the echoing port and
            ' for port 9, which has no link at all.
            Assert.False(master.Is_LCIC_Port(4))   ' answers, but not as LCIC-4CH
            Assert.False(master.Is_LCIC_Port(9))   ' no such port
            Process.Start("kill", other.Id.ToString()).WaitForExit()
        End Using
        Assert.Equal("USB Serial Port (COM3)", File.ReadAllLines(cSaved)(1))
    End Sub

    <Fact>
    Public Sub Job6_an_SCI_port_goes_through_the_RS485_address_scan()
        Using link As New ControllerLink(5)
            AsSciPort(5)
            ' A remembered SCI port at 57600 goes straight to the RS485 address scan without the
            ' dialog. The labels and the ticked MenuBR57600 show the saved rate carried through.
            SaveConfig("Communications Port (COM5)", 57600)
            NewProgram().Show()
            Assert.Equal(5, Master_M_Form.m_LCICPort)
        End Using
        Assert.Equal("RS232adr0", gsAddressScanString)
        Assert.False(F_SEL_RS485Address.Visible)
        Assert.Equal("SCI port COM5", F_SEL_RS485Address.LbLRS485Port.Text)
        Assert.Equal("PC Baudrate = 57600", F_SEL_RS485Address.LbLPCBaudrate.Text)
        Assert.True(F_SEL_PRT.MenuBR57600.Checked)
    End Sub

    <Fact>
    Public Sub Job6_the_scan_lists_the_cards_of_an_RS485_bus_and_Continue_takes_the_first()
        ' The bus serves cards 3 and 7 behind COM3. Address_Window_User's timer is disposed with
        ' the link when the Using ends.
        Using link As New ControllerLink(3, "--bus", "3,7"), user As Timer = ControllerLink.Address_Window_User()
            SaveConfig(link.PortName, 115200)
            Dim master As FrmDataLogger = NewProgram()
            master.Show()
            Assert.Equal({"3", "7"}, F_SEL_RS485Address.LstbxRS485AddressAuto.Items.Cast(Of String)().ToArray())
            Assert.Equal("USB2SCI port COM3", F_SEL_RS485Address.LbLRS485Port.Text)
            Assert.False(F_SEL_RS485Address.Visible)
            ' In these tests MenuItem64(k) stands for address k+1: 2 for card 3, 4 for 5, 6 for 7.
            ' The card in use is ticked and disabled, and the others stay enabled.
            Assert.True(master.MenuItem64(2).Checked And Not master.MenuItem64(2).Enabled And master.MenuItem64(6).Enabled)
            Assert.True(Shows(master, "3"))   ' card 3 weighs 3 kg
        End Using
    End Sub

    ''' <summary>Lets the logger sample until its weight panel shows w (5 s at most).</summary>
    Private Shared Function Shows(ByVal master As FrmDataLogger, ByVal w As String) As Boolean
        ' Delay(50) lets the logger's timers run between checks. After 5 s the last comparison is
        ' returned, so a weight that never shows gives False rather than hanging.
        Dim limit As Date = Now.AddSeconds(5)
        While master.LBLCurWgt.Text <> w AndAlso Now < limit
            Delay(50)
        End While
        Return master.LBLCurWgt.Text = w
    End Function

    ''' <summary>The right-click menu switches the logger to the card picked; a card off the bus leaves the one in use.</summary>
    <Fact>
    Public Sub Job6_the_address_menu_switches_the_logger_to_the_card_picked()
        Using link As New ControllerLink(3, "--bus", "3,5"), user As Timer = ControllerLink.Address_Window_User()
            SaveConfig(link.PortName, 115200)
            Dim master As FrmDataLogger = NewProgram()
            master.Show()
            Assert.True(Shows(master, "3"))
            master.MenuItem64(4).PerformClick()
            Assert.True(Shows(master, "5"))
            Assert.True(master.MenuItem64(4).Checked And Not master.MenuItem64(4).Enabled And master.MenuItem64(2).Enabled And Not master.MenuItem64(2).Checked)
            master.MenuItem64(2).PerformClick()
            Assert.True(Shows(master, "3"))
            ' Deleting the card file takes card 5 off the bus. Picking it then brings up the box
            ' that Answer closes with OK.
            File.Delete(link.CardFile(5))
            Assert.Equal("No response from address 5" & vbLf & vbCr & "Please select another address.", TorlatoJobTests.Answer("OK", AddressOf master.MenuItem64(4).PerformClick))
            ' Gives the logger time to return to card 3 before the weight and the menu ticks are
            ' checked.
            Delay(500)
            Assert.True(Shows(master, "3"))
            Assert.True(master.MenuItem64(2).Checked And Not master.MenuItem64(2).Enabled And master.MenuItem64(4).Enabled)
        End Using
    End Sub

    ''' <summary>The scan's way out: no address answers ("Yes" = another port), or the user's Stop; the user then takes a USB port.</summary>
    <Theory, InlineData("none"), InlineData("stop")>
    Public Sub Job6_no_address_found_or_Stop_leads_to_another_port(ByVal how As String)
        ' COM3 is a bus with one card and COM4 a plain USB link, the port the user falls back to.
        Using bus As New ControllerLink(3, "--bus", "3"), usb As New ControllerLink(4)
            ' In "none" the only card leaves the bus, so the scan finds no address.
            If how = "none" Then File.Delete(bus.CardFile(3))
            Dim t As New Timer With {.Interval = 100}
            ' In "stop" the Stop button is pressed as soon as the address window is visible. In
            ' "none" the tick does nothing.
            AddHandler t.Tick, Sub() If F_SEL_RS485Address IsNot Nothing AndAlso F_SEL_RS485Address.Visible AndAlso how = "stop" Then F_SEL_RS485Address.btnStop.PerformClick()
            mTimers.Add(t)
            t.Start()
            SaveConfig(bus.PortName, 115200)
            OnDialog(Sub() ClickRow("USB Serial Port (COM4)"))
            ' In "none" the box starting "No Address found" gets Yes, which means another port,
            ' and the dialog's step picks COM4. In "stop" no box comes up and sAsked stays empty.
            Dim sAsked As String = TorlatoJobTests.Answer("Yes", Sub() NewProgram().Show())
            ' Split on CR keeps only the box's first line. An empty sAsked yields one empty piece,
            ' which matches "".
            Assert.Equal(If(how = "none", "No Address found", ""), sAsked.Split(ChrW(13))(0))
            Assert.Equal(4, Master_M_Form.m_LCICPort)
        End Using
    End Sub

    ''' <summary>Ending ends the process, so a second test run does it and this one watches.</summary>
    <Theory, InlineData("menu"), InlineData("close")>
    Public Sub Job7_Exit_or_closing_the_dialog_ends_the_program(ByVal how As String)
        ' RunEndingChild runs Ending_child in a second test process with LORRALOR_END set to how.
        ' This test only checks that process's output.
        Dim sOut As String = ControllerLink.RunEndingChild("Tests.PortDialogTests.Ending_child", "LORRALOR_END", how, mRun)
        Assert.Contains("dialog up", sOut)
    End Sub

    <Fact>
    Public Sub Ending_child()
        Dim how As String = Environment.GetEnvironmentVariable("LORRALOR_END")
        ' In an ordinary run the variable is unset, so this test returns at once and passes.
        If String.IsNullOrEmpty(how) Then Exit Sub
        OnDialog(Sub()
                     Console.WriteLine("dialog up")
                     ' MenuExit or a plain Close of the dialog. Either one ends the child process,
                     ' which is why nothing follows Show.
                     If how = "menu" Then F_SEL_PRT.MenuExit.PerformClick() Else F_SEL_PRT.Close()
                 End Sub)
        NewProgram().Show()
    End Sub

    <Fact>
    Public Sub A_corrupt_saved_file_is_dropped_and_the_dialog_asks()
        Using link As New ControllerLink(3)
            ' A first line that is not the header makes the saved file unusable. The dialog asks,
            ' and the user's pick writes a valid file over it.
            File.WriteAllText(cSaved, "garbage" & vbCrLf)
            OnDialog(Sub() ClickRow("USB Serial Port (COM3)"))
            NewProgram().Show()
        End Using
        Assert.Equal("LastPortsConfigLCIC-WIM", File.ReadAllLines(cSaved)(0))
    End Sub

    <Theory>
    <InlineData("USB Serial Port (COM7)", True, 7, "USB port COM7")>
    <InlineData("Communications Port (COM1)", True, 1, "SCI port COM1")>
    <InlineData("ADAM-4561/4562 USB TO serial Comm Port (COM9)", True, 9, "USB2SCI port COM9")>
    <InlineData("Prolific USB-to-Serial Comm Port (COM6)", True, 6, "USB port COM6")>
    <InlineData("Standard Serial over Bluetooth link (COM4)", False, 4, Nothing)>
    <InlineData("ECP Printer Port (LPT1)", False, -1, Nothing)>
    Public Sub Port_names_are_classified(ByVal sName As String, ByVal bListed As Boolean, ByVal iPort As Integer, ByVal sShort As String)
        Using dlg As New frmInitLCICPort
            ' Is_USB2COM is private and reached by reflection. Invoke returns a boxed Boolean,
            ' which Assert.Equal compares with bListed.
            Dim isUsb2Com As MethodInfo = GetType(frmInitLCICPort).GetMethod("Is_USB2COM", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.Equal(bListed, isUsb2Com.Invoke(dlg, {sName}))
            ' A name with no COM number, as with LPT1, gives -1.
            Assert.Equal(iPort, dlg.GetPortNumber_From_Name(sName))
            ' PC_PortName is only checked for names that Is_USB2COM lists.
            If bListed Then Assert.Equal(sShort, dlg.PC_PortName(iPort))
        End Using
    End Sub

    ''' <summary>
    ''' A saved rate with no menu item, as 9600, falls back to 115200 both in iBaudRateCur and in
    ''' the menu.
    ''' </summary>
    <Theory, InlineData(19200, 19200), InlineData(57600, 57600), InlineData(9600, 115200)>
    Public Sub The_baud_menu_ticks_one_rate_and_uses_it(ByVal iSaved As Integer, ByVal iUsed As Integer)
        Using dlg As New frmInitLCICPort
            ' The five rate items. After the click on 28800, FindAll must return that item alone,
            ' so exactly one rate is ticked.
            Dim items() As MenuItem = {dlg.MenuBR19200, dlg.MenuBR28800, dlg.MenuBR38400, dlg.MenuBR57600, dlg.MenuBR115200}
            dlg.Check_menu_Baudrate0(iSaved)
            Assert.Equal(iUsed, iBaudRateCur)
            Assert.Equal(iUsed, dlg.Get_new_Boudrate_by_menu())
            dlg.MenuBR28800.PerformClick()
            Assert.Equal({dlg.MenuBR28800}, Array.FindAll(items, Function(m) m.Checked))
            Assert.Equal(28800, dlg.Get_new_Boudrate_by_menu())
        End Using
    End Sub

    <Fact>
    Public Sub Form_resources_are_blank_placeholders()
        For Each t As Type In {GetType(frmInitLCICPort), GetType(FrmDataLoggerParameters), GetType(frmGraph)}
            Assert.Null(New ComponentModel.ComponentResourceManager(t).GetObject("$this.Icon"))
        Next
    End Sub

    <Fact>
    Public Sub Polling_an_unchanged_port_list_reports_no_change()
        ' Flag_Port_List_Changed is private and read by reflection on the dialog that NewProgram
        ' made.
        Dim changed As FieldInfo = GetType(frmInitLCICPort).GetField("Flag_Port_List_Changed", BindingFlags.NonPublic Or BindingFlags.Instance)
        NewProgram()
        ' The first call fills the list and the second finds the same ports, so the flag is False.
        ' The new COM2 file then changes the list, and the flag turns True.
        F_SEL_PRT.Show_A_Ports(1)
        F_SEL_PRT.Show_A_Ports(1)
        Assert.False(changed.GetValue(F_SEL_PRT))
        File.WriteAllText("COM2", "")
        F_SEL_PRT.Show_A_Ports(1)
        Assert.True(changed.GetValue(F_SEL_PRT))
    End Sub

End Class
