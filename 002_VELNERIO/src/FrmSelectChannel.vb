''' <summary>
''' Builds the channel chooser at load time by cloning the designer's base group box, labels and
''' button into four channel panels placed side by side. The number of usable channels comes from
''' Master_M_Form.REAL_NumberOfChannels unless the board version string overrides it. Panels beyond
''' that count are disabled and show dashes instead of calibration data. Every cloned button shares
''' one click handler, which records the chosen channel from the button's Tag, shows zast2 and hides
''' this form. Closing this form ends the application.
''' </summary>
Public Class FrmSelectChannel
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Holds the last chosen channel number (1 to 4). It stays 0 until a channel button is clicked.
    ''' </summary>
    Friend SelectedChannel2 As Integer = 0


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
    Private Sub btnCH1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub btnCH2_Click(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    ''' <summary>
    ''' Each array is declared with upper bound 4, so it has slots 0 to 4. Only slots 1 to 4 are
    ''' filled, which lets a slot number equal its channel number.
    ''' </summary>
    Friend GrChannels(4) As GroupBox
    Friend btnChannels(4) As Button
    Friend LbLLastCalib(4) As Label
    Friend LbLDate(4) As Label
    Friend LbLTime(4) As Label


    Sub CreateChannelButtons()

        Dim lLeft, lTop, lWidht, lHeigh As Integer
        Dim lNumOfChannels As Integer = Master_M_Form.REAL_NumberOfChannels

        Dim k2 As Integer = 0
        Dim lTmp As String = ""

        ' The length check keeps Substring from throwing on short version strings. Those leave
        ' lTmp empty, so no Case matches and the master form's count stands.
        If s4CH_BoardVersionPoint.Length >= 4 Then lTmp = s4CH_BoardVersionPoint.Substring(0, 4)

        Select Case lTmp
            Case "V3.4" : lNumOfChannels = 2
            Case "V3.5" : lNumOfChannels = 4
        End Select

        ' All four panels are always created, whatever the channel count. The count only decides
        ' which ones are enabled.
        For k2 = 1 To 4

            Try
                GrChannels(k2) = New System.Windows.Forms.GroupBox
                lLeft = GrChannelBase.Left
                lTop = GrChannelBase.Top
                lWidht = GrChannelBase.Width
                lHeigh = GrChannelBase.Height()

                ' Panels step right by the base width plus a 10 pixel gap. For example, with Left
                ' 12 and Width 150, CH3 lands at 12 + 160 * 2 = 332.
                Me.GrChannels(k2).Location = New System.Drawing.Point(lLeft + (lWidht + 10) * (k2 - 1), lTop)
                Me.GrChannels(k2).Name = "btnChannel" & k2.ToString
                Me.GrChannels(k2).Size = New System.Drawing.Size(lWidht, lHeigh)
                Me.GrChannels(k2).TabIndex = 3 + k2
                Me.GrChannels(k2).Text = "CH" & k2.ToString
                Me.GrChannels(k2).Tag = k2

                Me.LbLLastCalib(k2) = New System.Windows.Forms.Label
                Me.LbLLastCalib(k2).Location = LbLLastCalibBase.Location
                Me.LbLLastCalib(k2).Name = "LbLLastCalib" & k2.ToString
                Me.LbLLastCalib(k2).Size = LbLLastCalibBase.Size
                Me.LbLLastCalib(k2).TabIndex = 3 + k2
                Me.LbLLastCalib(k2).Text = "LactCalib" & k2.ToString
                Me.LbLLastCalib(k2).Tag = k2


                Me.LbLDate(k2) = New System.Windows.Forms.Label
                Me.LbLDate(k2).Location = LbLDateBase.Location
                Me.LbLDate(k2).Name = "LbLDate" & k2.ToString
                Me.LbLDate(k2).Size = LbLDateBase.Size
                Me.LbLDate(k2).TabIndex = 3 + k2
                Me.LbLDate(k2).Text = "Date" & k2.ToString
                Me.LbLDate(k2).Tag = k2

                Me.LbLTime(k2) = New System.Windows.Forms.Label
                Me.LbLTime(k2).Location = LbLTimeBase.Location
                Me.LbLTime(k2).Name = "LbLTime" & k2.ToString
                Me.LbLTime(k2).Size = LbLTimeBase.Size
                Me.LbLTime(k2).TabIndex = 3 + k2
                Me.LbLTime(k2).Text = "Time" & k2.ToString
                Me.LbLTime(k2).Tag = k2

                Me.btnChannels(k2) = New System.Windows.Forms.Button
                Me.btnChannels(k2).Location = Me.btnChannelBase.Location
                Me.btnChannels(k2).Name = "btnChannel" & k2.ToString
                Me.btnChannels(k2).Size = Me.btnChannelBase.Size
                Me.btnChannels(k2).TabIndex = 3 + k2
                Me.btnChannels(k2).Text = "CH" & k2.ToString
                Me.btnChannels(k2).Tag = k2

                Me.GrChannels(k2).Controls.Add(Me.LbLLastCalib(k2))
                Me.GrChannels(k2).Controls.Add(Me.LbLTime(k2))
                Me.GrChannels(k2).Controls.Add(Me.LbLDate(k2))

                Me.GrChannels(k2).Controls.Add(Me.btnChannels(k2))
                ' The base button and all clones share this handler. The Tag set above is the only
                ' thing that tells them apart.
                AddHandler Me.btnChannels(k2).Click, AddressOf Me.btnChannelBase_Click

                Me.Controls.Add(Me.GrChannels(k2))

                ' With a "V3.4" board the count is 2, so CH3 and CH4 are greyed out.
                If k2 > lNumOfChannels Then
                    Me.GrChannels(k2).Enabled = False

                    Me.LbLLastCalib(k2).Text = "Last Calibration:"
                    Me.LbLDate(k2).Text = "---"
                    Me.LbLTime(k2).Text = "---"
                Else
                    Me.LbLLastCalib(k2).Text = "Last Calibration:"
                    Me.LbLDate(k2).Text = "" & Master_M_Form.ChannelCalibDate(k2)
                    Me.LbLTime(k2).Text = "Time: " & Master_M_Form.ChannelCalibTime(k2)
                End If
            Catch ex As Exception
                ' A failure in one channel only breaks into an attached debugger. The loop then
                ' carries on with the next channel.
                If Debugger.IsAttached Then Debugger.Break()
            End Try
        Next k2

    End Sub

    Private Sub FrmSelectChannel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Hide, used after a selection, does not raise Closed. Only an actual close reaches this
        ' call.
        Do_End_Application()

    End Sub

    Private Sub FrmSelectChannel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Calling CreateChannelButtons again would overwrite the arrays and add a second set of
        ' panels.
        CreateChannelButtons()
    End Sub

    Private Sub btnChannelBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChannelBase.Click

        ' The caption is set to the channel number taken from the clicked button's Tag.
        Me.Text = CInt(sender.tag)
        SelectedChannel2 = CInt(sender.tag)
        zast2.Show()
        Me.Hide()

    End Sub


End Class
