Option Strict Off
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Creates the program's windows and objects and loads the language texts; the main
        ''' window's first Activated does the rest (splash, port, channel, card layout).
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Init_Languages()
            Messages.Read_Messages_Text_InRef()
            TooltipsSettings.Read_Tooltips_Text_InRef()
            m_CommPort = New COMport_DirectUSB
            For i As Integer = 1 To 4
                OUTSTR(i) = New ClsSetPoint
            Next
            Master_M_Form = New Global.TORLATO.FrmTORLATOS
            Messages.Read_Controls_Text_InRef()
            Master_M_Form.CreateItems4LangCMenu()
            zast = New frmWelcome
            Frm_StaticMode = New FrmStaticMode
            F_SEL_PRT = New frmInitLCICPort
            Me.MainForm = Master_M_Form
        End Sub

    End Class

End Namespace
