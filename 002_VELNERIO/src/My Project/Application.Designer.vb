Option Strict Off
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Creates the wizard's objects; the main window's Load shows the splash and its first
        ''' activation runs the start-up (port, channel choice, step 1).
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Master_M_Form = New Global.VELNERIO.frm_LCIC_4CH_CALIB
            ' The language folders fill the language menu (Ctrl+L shows its button); Language.txt holds the choice.
            Read_Language_Choice()
            Master_M_Form.CreateItems4LangCMenu()
            zast2 = New Global.VELNERIO.frmWelcome
            F_SEL_PRT = New Global.LORRALOR.frmInitLCICPort
            m_CommPort = New Global.LORRALOR.COMport_DirectUSB
            Me.MainForm = Master_M_Form
        End Sub

    End Class

End Namespace
