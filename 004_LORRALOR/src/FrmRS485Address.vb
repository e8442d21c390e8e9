Option Strict Off
Option Explicit On

''' <summary>
''' RS-485 address dialog. The 64 address boxes show the scan state by colour (ColUnchecked,
''' ColChecked_And_Not_Detected, ColChecked_And_Detected); detected addresses go to the auto list
''' and are ticked in ChkLstbxRS485Address. Stop ends the scan (Flag_UserStoppedAddressScanning);
''' picking an address sets iFirstRS485Address, and Continue sets SelectAddress_Flag.
''' </summary>
Public Class FrmRS485Address
    Inherits System.Windows.Forms.Form

    Public chkAddressList(64) As CheckBox
    Public WithEvents ChkLstbxRS485Address As New CheckedListBox
    Public WithEvents LstbxRS485AddressAuto As New ListBox
    Public WithEvents btnStop As New Button
    Public WithEvents btnContinue As New Button
    Public LbLMsg, LbLRS485Port, LbLPCBaudrate, LbLTotalAddress, LbLTotalAddressNumber As Label
    Public LbLAddressToBeAccessedFirst, LbLAddressToBeAccessedFirstNumber As Label
    Public chkDefinedInAdvance As New CheckBox
    Public txtMaximalAddress As New TextBox
    Public txtTotal_NumberOfBoards As New TextBox

    Public Sub New()
        MyBase.New()
        Text = "RS485 Address"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(600, 400)
        Dim i As Integer
        For i = 1 To 64
            chkAddressList(i) = New CheckBox
            chkAddressList(i).Text = i.ToString()
            chkAddressList(i).BackColor = ColUnchecked
            chkAddressList(i).SetBounds(10 + ((i - 1) Mod 8) * 42, 10 + ((i - 1) \ 8) * 26, 40, 22)
            Controls.Add(chkAddressList(i))
            ChkLstbxRS485Address.Items.Add(i.ToString())
        Next
        LbLRS485Port = AddLabel("", 360, 10)
        LbLPCBaudrate = AddLabel("", 360, 34)
        LbLTotalAddress = AddLabel("Addresses found:", 360, 58)
        LbLTotalAddressNumber = AddLabel("0", 500, 58)
        LbLAddressToBeAccessedFirst = AddLabel("Address accessed first:", 360, 82)
        LbLAddressToBeAccessedFirstNumber = AddLabel("", 500, 82)
        LbLAddressToBeAccessedFirst.Visible = False
        LbLAddressToBeAccessedFirstNumber.Visible = False
        LstbxRS485AddressAuto.SetBounds(360, 110, 100, 110)
        ChkLstbxRS485Address.SetBounds(470, 110, 110, 110)
        ChkLstbxRS485Address.Visible = False
        chkDefinedInAdvance.Text = "Defined in advance"
        chkDefinedInAdvance.SetBounds(360, 226, 200, 22)
        AddLabel("Maximal address:", 360, 252)
        txtMaximalAddress.SetBounds(500, 250, 60, 22)
        txtMaximalAddress.Text = "64"
        AddLabel("Number of boards:", 360, 278)
        txtTotal_NumberOfBoards.SetBounds(500, 276, 60, 22)
        txtTotal_NumberOfBoards.Text = "1"
        LbLMsg = AddLabel("", 10, 226)
        LbLMsg.Size = New Size(340, 100)
        btnStop.Text = "Stop"
        btnStop.SetBounds(10, 350, 100, 30)
        btnContinue.Text = "Continue"
        btnContinue.SetBounds(120, 350, 100, 30)
        btnContinue.Enabled = False
        Controls.AddRange(New Control() {LstbxRS485AddressAuto, ChkLstbxRS485Address, chkDefinedInAdvance, txtMaximalAddress, txtTotal_NumberOfBoards, btnStop, btnContinue})
    End Sub

    Private Function AddLabel(ByVal sText As String, ByVal x As Integer, ByVal y As Integer) As Label
        Dim lbl As New Label
        lbl.Text = sText
        lbl.SetBounds(x, y, 140, 20)
        Controls.Add(lbl)
        Return lbl
    End Function

    ''' <summary>
    ''' Takes a scan reply, one "*&lt;address&gt;" CR entry per board, e.g. "*3" CR "*7" CR: marks
    ''' the boxes detected, lists and ticks the addresses, and makes the first one the address
    ''' accessed first when none is chosen.
    ''' </summary>
    Public Sub AddressesScanning(ByVal sScan As String)
        Dim sEntry As String
        For Each sEntry In sScan.Split(Convert.ToChar(vbCr))
            Dim iPos As Integer = sEntry.IndexOf("*")
            If iPos >= 0 AndAlso IsNumeric2(sEntry.Substring(iPos + 1)) Then
                Dim iAddress As Integer = CInt(sEntry.Substring(iPos + 1))
                If iAddress >= 1 And iAddress <= 64 Then
                    chkAddressList(iAddress).BackColor = ColChecked_And_Detected
                    chkAddressList(iAddress).Checked = True
                    If Not LstbxRS485AddressAuto.Items.Contains(iAddress.ToString()) Then LstbxRS485AddressAuto.Items.Add(iAddress.ToString())
                    ChkLstbxRS485Address.SetItemChecked(iAddress - 1, True)
                    If iFirstRS485Address < 1 Or iFirstRS485Address > 64 Then iFirstRS485Address = iAddress
                End If
            End If
        Next
        LbLTotalAddressNumber.Text = LstbxRS485AddressAuto.Items.Count.ToString()
    End Sub

    ''' <summary>
    ''' Shows or hides the list of all 64 addresses, where the user picks one by hand.
    ''' </summary>
    Public Sub Show_Address_List(ByVal bShow As Boolean)
        ChkLstbxRS485Address.Visible = bShow
    End Sub

    Public Sub Do_BackColorAddress(ByVal c As Color)
        Dim i As Integer
        For i = 1 To 64
            chkAddressList(i).BackColor = c
        Next
    End Sub

    ''' <summary>
    ''' Ticks the auto-detected addresses in the full list and returns how many there are.
    ''' </summary>
    Public Function Do_ChkLstbxRS485AddressAuto() As Integer
        Dim sAddress As String
        For Each sAddress In LstbxRS485AddressAuto.Items
            ChkLstbxRS485Address.SetItemChecked(CInt(sAddress) - 1, True)
        Next
        Return LstbxRS485AddressAuto.Items.Count
    End Function

    Public Sub Do_AutoContinuationStart()
        iAutoContinuationStart = GetTickCount()
    End Sub

    Public Sub Do_Active_Address(ByVal box As CheckBox)
        box.Checked = True
        box.Select()
    End Sub

    Public Sub btnStop__Click()
        Flag_UserStoppedAddressScanning = True
        btnStop.Enabled = False
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        btnStop__Click()
    End Sub

    Private Sub btnContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        SelectAddress_Flag = True
    End Sub

    ''' <summary>
    ''' A pick in either list becomes the address accessed first.
    ''' </summary>
    Private Sub Address_Picked(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstbxRS485AddressAuto.SelectedIndexChanged, ChkLstbxRS485Address.SelectedIndexChanged
        If sender.SelectedIndex < 0 Then Exit Sub
        iFirstRS485Address = CInt(sender.SelectedItem)
        sFirstRS485Address = iFirstRS485Address.ToString()
        LbLAddressToBeAccessedFirstNumber.Text = sFirstRS485Address
        LbLAddressToBeAccessedFirstNumber.Visible = True
        LbLAddressToBeAccessedFirst.Visible = True
    End Sub

End Class
