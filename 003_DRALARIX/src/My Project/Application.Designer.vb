Option Strict Off
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The main window, the splash and the two shared dialogs are made before the main window
        ''' shows: its first Activated event asks the port dialog for the port.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Master_M_Form = New Global.DRALARIX.A2d_Weight
            zast = New Global.LORRALOR.frmWelcome
            F_SEL_PRT = New Global.LORRALOR.frmInitLCICPort
            Me.MainForm = Master_M_Form
        End Sub

    End Class

End Namespace
