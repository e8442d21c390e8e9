''' <summary>
''' Edits a board's simulator parameters (a speed, five weights and five times) through text boxes.
''' ReadFromBoard_Simulator_Param sends each read command through the main form, which fills the
''' matching text box; the text is then parsed into a cached field. SaveToBoard_Simulator_Param
''' hands each text box, its cached field and its write command to the main form, then reads
''' everything back. Loading the form and clicking the button only raise flags on the main form
''' instead of calling these methods. Closing the form clears the main form's reference to it and
''' re-enables the menu item that shows it.
''' </summary>
Public Class frmWimSimulator


    ''' <summary>
    ''' Each parameter pairs an R read command and a W write command with the same number, both
    ''' ended by a carriage return, plus a cD_ value that is passed as the last argument of its read
    ''' call; the speed uses number 1127.
    ''' </summary>
    Const cR_Speed_Sim As String = "R1127" & ControlChars.Cr
    Const CW_Speed_Sim As String = "W1127" & ControlChars.Cr
    Const cD_Speed_Sim As Single = 20
    ''' <summary>
    ''' Holds the speed parsed from the text box after the last read. Save passes it beside the text
    ''' box, so it must be refreshed after every read.
    ''' </summary>
    Dim fSpeed_Sim_km_h As Single = 1
    Const cMin_Speed_Sim_km_h As Single = 0.01
    Const cMax_Speed_Sim_km_h As Single = 500

    Const cR_Wgt0_Sim As String = "R1130" & ControlChars.Cr
    Const CW_Wgt0_Sim As String = "W1130" & ControlChars.Cr
    Const cD_Wgt0_Sim As Single = 0
    Dim f_Wgt0_Sim As Single = 1

    Dim f_Wgt1_Sim As Single = 1
    Dim f_Wgt2_Sim As Single = 1
    Dim f_Wgt3_Sim As Single = 1
    Dim f_Wgt4_Sim As Single = 1
    Dim f_Wgt5_Sim As Single = 1

    ''' <summary>
    ''' Times use the numbers 1120 to 1124 and weights use 1130 to 1134, so stage N has time 112N
    ''' and weight 113N.
    ''' </summary>
    Const cR_Time0_1_Sim As String = "R1120" & ControlChars.Cr
    Const CW_Time0_1_Sim As String = "W1120" & ControlChars.Cr
    Const cD_Time0_1_Sim As Single = 2000
    Dim fTime0_1_ms As Single = 1
    Dim fTime1_2_ms As Single = 1
    Dim fTime2_3_ms As Single = 1
    Dim fTime3_4_ms As Single = 1
    Dim fTime4_5_ms As Single = 1

    Const cR_Wgt1_Sim As String = "R1131" & ControlChars.Cr
    Const CW_Wgt1_Sim As String = "W1131" & ControlChars.Cr
    Const cD_Wgt1_Sim As Single = 0

    Const cR_Time1_2_Sim As String = "R1121" & ControlChars.Cr
    Const CW_Time1_2_Sim As String = "W1121" & ControlChars.Cr
    Const cD_Time1_2_Sim As Single = 50

    Const cR_Wgt2_Sim As String = "R1132" & ControlChars.Cr
    Const CW_Wgt2_Sim As String = "W1132" & ControlChars.Cr
    Const cD_Wgt2_Sim As Single = 1000

    Const cR_Time2_3_Sim As String = "R1122" & ControlChars.Cr
    Const CW_Time2_3_Sim As String = "W1122" & ControlChars.Cr
    Const cD_Time2_3_Sim As Single = 100

    Const cR_Wgt3_Sim As String = "R1133" & ControlChars.Cr
    Const CW_Wgt3_Sim As String = "W1133" & ControlChars.Cr
    Const cD_Wgt3_Sim As Single = 1000

    Const cR_Time3_4_Sim As String = "R1123" & ControlChars.Cr
    Const CW_Time3_4_Sim As String = "W1123" & ControlChars.Cr
    Const cD_Time3_4_Sim As Single = 50

    Const cR_Wgt4_Sim As String = "R1134" & ControlChars.Cr
    Const CW_Wgt4_Sim As String = "W1134" & ControlChars.Cr
    Const cD_Wgt4_Sim As Single = 0

    Const cR_Time4_5_Sim As String = "R1124" & ControlChars.Cr
    Const CW_Time4_5_Sim As String = "W1124" & ControlChars.Cr
    Const cD_Time4_5_Sim As Single = 1000

    ''' <summary>
    ''' Nothing the form is clears the main form's reference to it, so the main form can create a
    ''' new simulator form later.
    ''' </summary>
    Private Sub frmWimSimulator_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        GlobalConsts.Master_M_Form.SimulatorForm = Nothing
        GlobalConsts.Master_M_Form.ctmShowSimulatorForm.Enabled = True
    End Sub

    ''' <summary>
    ''' Speed is sent first, then weights 0 to 4, then times 0_1 to 4_5. Each call gets the text
    ''' box, the cached value from the last read and that parameter's W command.
    ''' </summary>
    Sub SaveToBoard_Simulator_Param()
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtSpeed_Sim_km_h, fSpeed_Sim_km_h, CW_Speed_Sim)

        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtWeight0, f_Wgt0_Sim, CW_Wgt0_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtWeight1, f_Wgt1_Sim, CW_Wgt1_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtWeight2, f_Wgt2_Sim, CW_Wgt2_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtWeight3, f_Wgt3_Sim, CW_Wgt3_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtWeight4, f_Wgt4_Sim, CW_Wgt4_Sim)

        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtTime0_1_ms, fTime0_1_ms, CW_Time0_1_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtTime1_2_ms, fTime1_2_ms, CW_Time1_2_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtTime2_3_ms, fTime2_3_ms, CW_Time2_3_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtTime3_4_ms, fTime3_4_ms, CW_Time3_4_Sim)
        GlobalConsts.Master_M_Form.If_fParam_is_New_Then_Save_to_Board(txtTime4_5_ms, fTime4_5_ms, CW_Time4_5_Sim)
        ' Reading back afterwards replaces the text boxes and cached fields with what the board
        ' reports, so the next save compares against the board's values.
        ReadFromBoard_Simulator_Param()

    End Sub

    ''' <summary>
    ''' Each parameter is read and parsed in turn, with weight N read just before time N to N+1. The
    ''' string s is passed to every call and is not used in this method.
    ''' </summary>
    Sub ReadFromBoard_Simulator_Param()
        Dim s As String
        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Speed_Sim, txtSpeed_Sim_km_h, "0.00", s, cD_Speed_Sim)
        ' CSng parses the text just written by the read call, using the current culture. It throws
        ' if the text is empty or not numeric.
        fSpeed_Sim_km_h = CSng(txtSpeed_Sim_km_h.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Wgt0_Sim, txtWeight0, "0.00", s, cD_Wgt0_Sim)
        f_Wgt0_Sim = CSng(txtWeight0.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Time0_1_Sim, txtTime0_1_ms, "0.00", s, cD_Time0_1_Sim)
        fTime0_1_ms = CSng(txtTime0_1_ms.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Wgt1_Sim, txtWeight1, "0.00", s, cD_Wgt1_Sim)
        f_Wgt1_Sim = CSng(txtWeight1.Text)
        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Time1_2_Sim, txtTime1_2_ms, "0.00", s, cD_Time1_2_Sim)
        fTime1_2_ms = CSng(txtTime1_2_ms.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Wgt2_Sim, txtWeight2, "0.00", s, cD_Wgt2_Sim)
        f_Wgt2_Sim = CSng(txtWeight2.Text)
        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Time2_3_Sim, txtTime2_3_ms, "0.00", s, cD_Time2_3_Sim)
        fTime2_3_ms = CSng(txtTime2_3_ms.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Wgt3_Sim, txtWeight3, "0.00", s, cD_Wgt3_Sim)
        f_Wgt3_Sim = CSng(txtWeight3.Text)
        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Time3_4_Sim, txtTime3_4_ms, "0.00", s, cD_Time3_4_Sim)
        fTime3_4_ms = CSng(txtTime3_4_ms.Text)

        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Wgt4_Sim, txtWeight4, "0.00", s, cD_Wgt4_Sim)
        f_Wgt4_Sim = CSng(txtWeight4.Text)
        GlobalConsts.Master_M_Form.Read_ELRELIO_WIM(cR_Time4_5_Sim, txtTime4_5_ms, "0.00", s, cD_Time4_5_Sim)
        fTime4_5_ms = CSng(txtTime4_5_ms.Text)

    End Sub

    ''' <summary>
    ''' Only sets a flag on the main form; the parameters are not read here.
    ''' </summary>
    Private Sub frmWimSimulator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GlobalConsts.Master_M_Form.Read_Simulator_Param_Flag = True
    End Sub

    ''' <summary>
    ''' Only sets a flag on the main form; nothing is written to the board from this handler.
    ''' </summary>
    Private Sub btnSaveToBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToBord.Click
        GlobalConsts.Master_M_Form.Save_Simulator_Param_Flag = True
    End Sub

End Class
