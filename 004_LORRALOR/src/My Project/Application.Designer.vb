Option Strict Off
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The main window comes first: the port dialog fills its port list when it loads.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Master_M_Form = New Global.LORRALOR.FrmDataLogger
            F_SEL_PRT = New Global.LORRALOR.frmInitLCICPort
            Me.MainForm = Master_M_Form
        End Sub

    End Class

End Namespace
