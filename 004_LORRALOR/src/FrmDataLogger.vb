Option Strict Off
Option Explicit On

''' <summary>
''' Main window of the data logger (Master_M_Form). Its Load gets the controller's port from the
''' port dialog and checks it with Is_LCIC_Port before the window opens; the dialog calls back
''' into the port members below.
''' </summary>
Public Class FrmDataLogger

    Public m_LCICPort As Integer
    Public MenuItem64(63) As MenuItem
    Public sCard_version As String = ""

    ''' <summary>
    ''' Repeats until the chosen port answers as LCIC-4CH. A port that does not is marked in
    ''' COMM_PortsNotLCIC_WIM, and the dialog waits for another choice.
    ''' </summary>
    Private Sub FrmDataLogger_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iPort As Integer
        m_CommPort = New COMport_DirectUSB
        Do
            iPort = F_SEL_PRT.Get_Port_NumberFromFile()
            If Is_LCIC_Port(iPort) Then Exit Do
            MessageBox.Show("This port is not connected to LCIC-4CH." & vbCr & "Select, please, another port", "Error", MessageBoxButtons.OK)
            F_SEL_PRT.COMM_PortsNotLCIC_WIM(iPort) = 1
            F_SEL_PRT.ShowPorts(0)
            F_SEL_PRT.btnUserAction.Text = "Click when disconnected"
            F_SEL_PRT.btnStart.Enabled = False
            F_SEL_PRT.ManualSelectedPort_flag = False
        Loop
        MasterForm_Flag = True
        F_SEL_PRT.Save_LastPort_Config(iPort)
        LbLShortPortName.Text = sShortPortName & ", BaudRate = " & iBaudRateCur
        F_SEL_PRT.Close()
    End Sub

    ''' <summary>
    ''' Opens the port at iBaudRateCur, 8N1, and sends "V" up to 3 times; True when a reply holds
    ''' an LCIC-4CH version, e.g. "LCIC-4CH-V3.128". The port stays open on success.
    ''' </summary>
    Public Function Is_LCIC_Port(ByVal port As Integer) As Boolean
        Dim iTry, iPos As Integer
        m_LCICPort = port
        Try
            m_CommPort.Close()
            m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
        Catch ex As Exception
            Add_to_LogFile("Is_LCIC_Port(" & port & "): " & ex.Message)
            Return False
        End Try
        For iTry = 1 To 3
            Try
                m_CommPort.ClearInputBuffer()
                m_CommPort.WriteCOM("V")
                Delay(10)
                m_CommPort.ReadCOM(20)
                iPos = m_CommPort.InputStreamString.IndexOf("LCIC-4CH-V")
                If iPos >= 0 Then
                    sCard_version = m_CommPort.InputStreamString.Substring(iPos).Trim()
                    Me.Text = "Data Logger, Controller-Version " & sCard_version
                    Return True
                End If
            Catch ex As Exception
                Add_to_LogFile("Is_LCIC_Port(" & port & "): " & ex.Message)
            End Try
        Next
        m_CommPort.Close()
        Return False
    End Function

    ''' <summary>
    ''' Opens the port at 115200 and reads what the device sends; True if anything came.
    ''' </summary>
    Public Function Listen_Comm_Port(ByVal port As Integer, ByRef FirstLCIC_WIM_response As String) As Boolean
        Try
            m_LCICPort = port
            iBaudRateCur = 115200
            m_CommPort.Close()
            m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            m_CommPort.ReadCOM(50)
            FirstLCIC_WIM_response = m_CommPort.InputStreamString
            Return FirstLCIC_WIM_response <> ""
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ClosePort(ByVal port As Integer) As Boolean
        m_CommPort.Close()
        Return True
    End Function

    ''' <summary>
    ''' One context-menu item "RS485-&gt;n" per address ticked in the address dialog, at
    ''' MenuItem64(n - 1); the current address is checked and disabled.
    ''' </summary>
    Public Sub CreateItemsForConMenu()
        Dim j As Integer
        iPrev_RS485Address = iFirstRS485Address
        For j = 0 To 63
            If F_SEL_RS485Address.ChkLstbxRS485Address.GetItemCheckState(j) = CheckState.Checked Then
                MenuItem64(j) = New MenuItem("RS485->" & j + 1)
                ContextMenuSelectAddress.MenuItems.Add(MenuItem64(j))
                MenuItem64(j).Enabled = (j + 1 <> iFirstRS485Address)
                MenuItem64(j).Checked = Not MenuItem64(j).Enabled
            End If
        Next
    End Sub

End Class
