Option Strict Off
Option Explicit On

''' <summary>
''' Tooltip texts of the calibration wizard. The ones ending in ": " get a value appended.
''' </summary>
Public Module Tooltips
    ''' <summary>
    ''' The text ties the calibration name to the library file name; Is_FileName_Valid removes the
    ''' characters a file name can't hold.
    ''' </summary>
    Public TipCalibName As String = "Name of the calibration (up to 27 characters); also the library file name"
    Public TipCbxLoadCellmV_V As String = "Rated output of the load cell in mV/V"
    Public TipCbx_Unit As String = "Unit of the weight: g, kg, ton, oz or lb"
    Public TipCbxResolution As String = "Display resolution: the step of the weight shown"
    Public TiptxtMaximumLoad As String = "The largest load that will be put on the scale"
    ''' <summary>
    ''' vbCr breaks the tip into two lines, the second covering scales carried by several load
    ''' cells.
    ''' </summary>
    Public csTip_Full_Load_Cell_Capacity_for_Step_2 As String = "Rated capacity of the load cell," & vbCr & _
        "or the sum of the capacities when several load cells carry the scale"
    Public TipZeroBalance As String = "Zero balance of the load cell from its data sheet, in % of the rated output"
    Public TipCheckTomakeManualcalibration As String = "Check to calibrate from the load cell's data sheet, without weights"
    Public TipUncheckTomakeManualcalibration As String = "Uncheck to calibrate with a zero and a known weight"
    Public gTipPreview As String = "The weight with the new calibration, before it is saved to the board"
    ''' <summary>
    ''' These four tips end with ": " so the value can be appended directly.
    ''' </summary>
    Public gsOld_ZeroA2D__Tip As String = "Zero on the board: "
    Public gsNew_ZeroA2D__Tip As String = "New zero: "
    Public gsPrevCalibEff_Tip As String = "Previous calibration efficiency: "
    Public gsPreviousGain_Tip As String = "Previous value: "
End Module
