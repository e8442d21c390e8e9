''' <summary>
''' Lets the user pick one of four measurement channels by clicking a button. On Load it builds four
''' group boxes side by side, each with a button and calibration labels copied from designer-placed
''' base controls. The number of usable channels is taken from the master form, and a known board
''' version string overrides it. Channels beyond that count are disabled and show dashes. A click
''' stores the channel number in SelectedChannel and hides the form, while closing it ends the
''' application.
''' </summary>
Public Class FrmSelectChannel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the 1-based channel number. It stays 0 until a channel button is clicked.
    ''' </summary>
    Friend SelectedChannel As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hide rather than Close keeps the Closed handler, which ends the application, from running.
    ''' </summary>
    Private Sub btnCH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectedChannel = 1
        Me.Hide()
    End Sub

    Private Sub btnCH2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectedChannel = 2
        Me.Hide()
    End Sub
    ''' <summary>
    ''' The arrays have an upper bound of 4, so indices 1 to 4 match channel numbers and slot 0
    ''' stays empty.
    ''' </summary>
    Friend GrChannels(4) As System.Windows.Forms.GroupBox

    Friend btnChannels(4) As System.Windows.Forms.Button
    Friend LbLLastCalib(4) As System.Windows.Forms.Label

    Friend LbLDate(4) As System.Windows.Forms.Label
    Friend LbLTime(4) As System.Windows.Forms.Label

    Public Sub CreateChannelButtons()


        Dim X, Y, H, W As Integer
        Dim i As Integer
        ' j is how many channels are enabled. It starts from the master form's count.
        Dim j As Integer = Master_M_Form.REAL_NumberOfChannels

        i = 0

        Dim s As String = s4CH_BoardVersionPoint.Substring(0, 4)

        ' The first four characters of the board version decide the count: "V3.4" gives 2, "V3.5"
        ' gives 4, and any other value keeps the master form's count.
        Select Case s
            Case "V3.4"
                j = 2
            Case "V3.5"
                j = 4

        End Select

        For i = 1 To 4

            Try
                GrChannels(i) = New System.Windows.Forms.GroupBox

                ' The size and position are read again from the designer base box on each pass.
                X = GrChannelBase.Left
                Y = GrChannelBase.Top
                W = GrChannelBase.Width
                H = GrChannelBase.Height

                ' Boxes sit in a row with a 10-pixel gap. For example, with base Left 12 and Width
                ' 150, channel 3 lands at 12 + 160 * 2 = 332.
                GrChannels(i).Location = New Point(X + (W + 10) * (i - 1), Y)
                GrChannels(i).Name = "btnChannel" & i
                GrChannels(i).Size = New Size(W, H)
                GrChannels(i).TabIndex = 3 + i
                GrChannels(i).Text = Messages.sSC_Channel & i
                GrChannels(i).Tag = i

                LbLLastCalib(i) = New Label
                ' Child locations are copied unchanged, so each control takes the base control's
                ' offset inside its own group box.
                LbLLastCalib(i).Location = LbLLastCalibBase.Location
                LbLLastCalib(i).Name = "LbLLastCalib" & i
                LbLLastCalib(i).Size = LbLLastCalibBase.Size
                LbLLastCalib(i).TabIndex = 3 + i
                LbLLastCalib(i).Text = "LactCalib" & i
                LbLLastCalib(i).Tag = i

                LbLDate(i) = New Label
                LbLDate(i).Location = LbLDateBase.Location
                LbLDate(i).Name = "LbLDate" & i
                LbLDate(i).Size = LbLDateBase.Size
                LbLDate(i).TabIndex = 3 + i
                LbLDate(i).Text = "Date" & i
                LbLDate(i).Tag = i

                LbLTime(i) = New Label
                LbLTime(i).Location = LbLTimeBase.Location
                LbLTime(i).Name = "LbLTime" & i
                LbLTime(i).Size = LbLTimeBase.Size
                LbLTime(i).TabIndex = 3 + i
                LbLTime(i).Text = "Time" & i
                LbLTime(i).Tag = i

                btnChannels(i) = New Button()
                btnChannels(i).Location = btnChannelBase.Location
                btnChannels(i).Name = "btnChannel" & i
                btnChannels(i).Size = btnChannelBase.Size
                btnChannels(i).TabIndex = 3 + i
                btnChannels(i).Text = Messages.sSC_Channel & i
                btnChannels(i).Tag = i

                GrChannels(i).Controls.Add(LbLLastCalib(i))
                GrChannels(i).Controls.Add(LbLTime(i))
                GrChannels(i).Controls.Add(LbLDate(i))

                GrChannels(i).Controls.Add(btnChannels(i))


                ' Every generated button shares the base handler, which tells channels apart only
                ' by Tag.
                AddHandler btnChannels(i).Click, AddressOf btnChannelBase_Click
                Me.Controls.Add(GrChannels(i))

                ' With "V3.4", j is 2, so channels 3 and 4 are disabled and show "---" instead of
                ' calibration data.
                If (i > j) Then
                    GrChannels(i).Enabled = False
                    LbLLastCalib(i).Text = Messages.sSC_Last_Calibration
                    LbLDate(i).Text = "---"
                    LbLTime(i).Text = "---"
                Else
                    LbLLastCalib(i).Text = Messages.sSC_Last_Calibration
                    ' The calibration arrays on the master form are indexed by channel number 1 to
                    ' 4.
                    LbLDate(i).Text = "   " & Master_M_Form.ChannelCalibDate(i)
                    LbLTime(i).Text = Messages.sSC_Time & Master_M_Form.ChannelCalibTime(i)
                End If

            Catch ex As Exception
                ' A failure on one channel is traced and breaks into an attached debugger, then the
                ' loop goes on to the next channel.
                System.Diagnostics.Trace.WriteLine("Channel " & i & ": " & ex.ToString())
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Closing this window ends the whole application, so a selection must only hide it.
    ''' </summary>
    Private Sub FrmSelectChannel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Do_End_Application()

    End Sub
    Private Sub FrmSelectChannel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateChannelButtons()

    End Sub

    Private Sub btnChannelBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChannelBase.Click
        btnChannelBase__Click(sender)

    End Sub
    Private Sub btnChannelBase__Click(ByVal sender)
        ' Tag holds the channel number set when the button was created. The title shows that
        ' number before the form hides.
        Me.Text = CStr(CInt(sender.tag))
        SelectedChannel = sender.tag
        Me.Hide()

    End Sub

End Class
