Option Strict Off
Option Explicit On

''' <summary>
''' Texts the programs share, in English; the language files may replace them. Also the language
''' folders and the language button.
''' </summary>
Public Module CommonMessages

#Region "Texts"
    ''' <summary>
    ''' The texts in this region are English defaults held in public fields, so any of them can be
    ''' given a new value while the program runs.
    ''' </summary>
    Public cAttention As String = "Attention"
    Public sError As String = "Error"
    Public sErrorReading As String = "Error reading from the controller."
    Public PleaseNote As String = "Please note:"
    Public csInvalid_Data As String = "Invalid data"
    Public csValue_out_of_range As String = "Value out of range"
    Public csOverflow As String = "Overflow"
    Public csUnderflow As String = "Underflow"
    Public csSuspend As String = "Suspend"
    Public csResume As String = "Resume"
    Public csClickSuspend2runOtherAppl As String = "Click to release the controller for another application"
    Public csClickResume2reconnectThisAppL1 As String = "Click to reconnect this application"
    Public csClickResume2reconnectThisAppL2 As String = "to the controller"
    Public csBoardIsBuzyByAnotherApplication As String = "The controller is in use by another application"
    Public csRS485Please_Wait0 As String = "Please wait..."
    Public csRS485Please_Wait1 As String = "Click XXXXX to stop the scan of the RS485 addresses."
    Public WaitPlease_ As String = "Please wait..."
    Public WithAddress As String = " with RS485 address XXXXX"
    Public CouldNotOpenXport As String = "Could not open port COMXXXXX"
    Public BoardIsInUseByaAnAppL1 As String = "The controller may be in use by another application."
    Public BoardIsInUseByaAnAppL2 As String = "Click 'Yes' to try another port or 'No' to end the program."
    Public sPortIsNotConnected2Card As String = "This port is not connected to a controller."
    Public SelectAnotherPort As String = "Please select another port."
    Public cClick_when_Disconnected As String = "Click when disconnected"
    Public ReadingErrInternParam0 As String = "Error reading the internal parameters."
    Public ReadingErrInternParam1 As String = "The USB link may be unstable."
    Public ReadingErrInternParam2 As String = "Please check the cable and restart the program."
    Public NoResponseFromAddress As String = "No response from RS485 address XXXXX."
    Public PleaseSelectAnotherAddress As String = "Please select another address."
    Public PleaseRestartTheBoard As String = "Please restart the controller."
    Public sCOMMproblem1 As String = "Communication problem"
    Public LbLTimeoutMessage_Text As String = "Parameters stay unlocked for XXXXX seconds"
    Public MsgLangChanged As String = "The new language is used from the next start of the program."
    Public BoardIsBusyIn As String = "The controller is busy in XXXXX."
    Public DoUwantToExitFrom As String = "Do you want to leave XXXXX?"
    Public ProgramWillTerminate As String = "The program will terminate."
    Public sMake_sure_input1 As String = "Make sure that input 1 is off."
    Public sClickNotoEnd1 As String = "Click 'No' to end the program."
    Public sClickNotoIgnore0 As String = "Click 'No' to ignore."
    Public sMsgNoComm_tion_BR19200_1 As String = "No controller answered at 19200 baud or lower."
    Public sMsgNoComm_tion_BR19200_2 As String = "The PC baud rate is set to 115200."
    Public sMsgNoComm_tion_BR19200_3 As String = "If the controllers use another baud rate,"
    Public sMsgNoComm_tion_BR19200_4 As String = "set the same rate on all of them"
    Public sMsgNoComm_tion_BR19200_5 As String = "and on the port in the port selection window."
    Public sMsgNoComm_tion_BR19200_6 As String = "The address scan starts again"
    Public sMsgNoComm_tion_BR19200_7 As String = "when you click 'OK'."
    Public TheVersionNotSupportsChan34 As String = "This controller version has no channel XXXXX."
    Public TheChannelNotAvailable As String = "Channel not available"
    Public sAre_you_sure_you_want_to_change As String = "Are you sure you want to change "
    Public sThis_will_cause_a_card_reset As String = "This will reset the controller."
    Public theSCIBaudRate_to As String = "the SCI baud rate to XXXXX?"
    Public theSamplingRate_to As String = "the sampling rate to XXXXX?"
    ''' <summary>
    ''' Module fields are set in the order they are written, so these combined texts are built once
    ''' from the English parts above, e.g. "Are you sure you want to change the SCI baud rate to
    ''' XXXXX?". Giving a part a new value later leaves the combined text as it was unless it is
    ''' rebuilt too, and moving a part below this line would make it Nothing here, so it would add
    ''' no text.
    ''' </summary>
    Public sNewBaudRate_WarningLeft As String = sAre_you_sure_you_want_to_change & theSCIBaudRate_to
    ''' <summary>
    ''' The leading vbCrLf puts the reset warning on a line of its own under the question in the
    ''' Left text.
    ''' </summary>
    Public sNewBaudRate_WarningRight As String = vbCrLf & sThis_will_cause_a_card_reset
    Public sNewSamplingRate_WarningLeft As String = sAre_you_sure_you_want_to_change & theSamplingRate_to
    Public sNewSamplingRate_WarningRight As String = vbCrLf & sThis_will_cause_a_card_reset
    Public LbLStability_Text As String = "Stability"
    Public LbLStabilityComments_Text As String = ""
#End Region

#Region "Languages"
    ''' <summary>Folder holding one folder per language with the program's language files.</summary>
    Public sLangDir As String = CurDir() & "\Languages\"
    ''' <summary>The language folders; a folder that lacks a file stands as sLangDir &amp; sInvalid_Lang.</summary>
    Public LangDirs() As String = {}
    Public sInvalid_Lang As String = "Invalid"
    ''' <summary>File holding the name of the chosen language.</summary>
    Public sFull_Path_Lang_txt As String = CurDir() & "\Language.txt"
    ''' <summary>
    ''' Used when Language.txt does not exist; Read_Language_Choice replaces it with the file's
    ''' first line.
    ''' </summary>
    Public sStart_Lang As String = "ENGLISH"
    Public sLast__Lang As String = ""
    ''' <summary>
    ''' Do_CTRL_L shows this text and the next joined together, and tests the label against the same
    ''' joined text before it clears the label.
    ''' </summary>
    Public sLang_Missing_files As String = ""
    Public sLang_Faulty_files As String = ""

    ''' <summary>Lists the language folders (sLangDir &amp; name) and reads the chosen language from sFull_Path_Lang_txt.</summary>
    Public Sub Read_Language_Choice()
        ' If the folder is missing, LangDirs stays the empty array. Each full path from
        ' GetDirectories is rebuilt as sLangDir plus the folder's last name, so every entry begins
        ' with sLangDir exactly as it is written here.
        If IO.Directory.Exists(sLangDir) Then LangDirs = Array.ConvertAll(IO.Directory.GetDirectories(sLangDir), Function(d) sLangDir & IO.Path.GetFileName(d))
        ' Only the first line of the file is read, with spaces trimmed from both ends, e.g. "
        ' ENGLISH " gives "ENGLISH".
        If IO.File.Exists(sFull_Path_Lang_txt) Then sStart_Lang = IO.File.ReadAllLines(sFull_Path_Lang_txt)(0).Trim()
        ' Both fields hold the same name after this call, whether the name came from the file or
        ' from the default.
        sLast__Lang = sStart_Lang
    End Sub

    ''' <summary>
    ''' Ctrl+L shows or hides the language button; shown, the error line names missing or faulty
    ''' language files, and hiding it takes that line away again (any other message stays).
    ''' </summary>
    Public Sub Do_CTRL_L(ByVal btnLang As Button, ByVal lblErr As Label)
        ' Each call turns the button's visibility the other way, so pressing the key twice puts
        ' the button back as it was.
        btnLang.Visible = Not btnLang.Visible
        ' The error line is filled only when the button has just become visible and at least one
        ' of the two lists has text. When both are empty, the label keeps what it already shows.
        If btnLang.Visible And (sLang_Missing_files & sLang_Faulty_files) <> "" Then
            lblErr.Text = sLang_Missing_files & sLang_Faulty_files
            lblErr.Visible = True
        ElseIf Not btnLang.Visible And lblErr.Text = sLang_Missing_files & sLang_Faulty_files Then
            lblErr.Text = ""
        End If
    End Sub
#End Region

End Module
