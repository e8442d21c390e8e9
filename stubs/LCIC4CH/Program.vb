' Stand-in for the LCIC-4CH controller card, written for this project. It plays one card on its
' standard input and output (raw bytes), so that
'   socat pty,raw,echo=0,link=COM3 EXEC:"mono LCIC4CH.exe --type 3"
' puts it behind a pty link COM3 that a program opens as a file.
'
' Options: --type N   card type 1 Fill, 2 Cow, 3 WIM (default), 4 Catch (CAW), 5 Check (CHW),
'                     6 Catch-WAM, 7 Sort; "V" answers LCIC-4CH-V<N>.<nnn>, e.g. LCIC-4CH-V3.128
'          --version X.YYY   firmware version instead of the type's default
'          --load FILE       load file (default LCIC4CH_load.txt in the working folder)
'          --password WORD   board lock word (default none)
'          --bus 3,5,7       a bus of cards at these RS-485 addresses (see RS-485 below)
'
' Load file, read again on every request: line n (n = 1..4) holds the A/D counts of channel n
' (the first word of the line counts; a missing, empty or unreadable line means the channel's
' calibration zero, an empty scale). An optional line 5 holds the 8 input bits as "I" gives them
' (first = input 8); input 7 = 1 puts the car weighing into static mode.
' Weight of channel ch = (A/D - zero) * gain * resolution step, with zero = register ch*1000+6
' (or the manual zero after "z"), gain = ch*1000+7 and the step of resolution index ch*1000+5
' (0.0001 ... 50 in 1-2-5 steps). The initial calibration is zero 100000, gain 0.01, index 12
' (step 1), unit kg: 100 counts per kg.
'
' Replies end in CR, but the bare channel digit that "0" and "1".."4" give. Registers: "R<n>" ->
' "<n> <value %e>", unset "-1.797693e+308"; "W<n>" -> "<n>", then the value line -> "<value> OK"
' ("ok" for 10298). A number line right after an "R" reply, with no "W" before it, is echoed.
' Weights "?" and "!" in %e ("1.234500e+01"); "<" plain integer; "!" = channel 1 CR channel 2 CR CR.
' "O"/"I" = 8 characters 0/1, first = output/input 8.
' Upper-case output letters set the output's status to 0, lower-case to 1; they are answered
' with the "O" status in general mode only (in a weighing mode nothing is read back).
' "w" enters the card type's weighing mode ("V" then answers its name, e.g. "Wim-mode"); "x"
' leaves it ("Exit from Wim-mode"), in general mode "x" gives "ms=<board ms>". In a weighing mode
' "l" gives "L=<wheels>" (general mode: "l"), "S" "[" "]" are the simulator (both/left/right
' wheel from registers 810-813/820-823), "v" toggles hunting: channel 1 (left) and 2 (right)
' count a wheel each time their weight rises above the threshold ch*1000+42 and falls back; the
' wheel weight is the peak, the speed is scale width ch*1000+44 (m) over the time above the
' threshold. "#<n>" -> "#L_<axle>_<D|S>_<weight>_<speed>_0", unknown n "#<n>__-1__".
' In static mode "{" accepts an axle (both sides above threshold) -> "OK {", or "Err 99 {"
' (too low) / "Err 97 {" (last axle not yet removed); "}" ends the car -> "}", or "} Err=95"
' (weight on the scales) / "} Err=93" (no axle). Elsewhere "{" -> "OK {", "}" -> "}".
'
' Commands the code does not show:
' - "&" = status for get_i_LAWE_Flag_Main_LED. Reply "&<wheels> <weight code> <error> <LED>",
'   four integers, e.g. "&4 0 0 1020". wheels = wheels of the car being weighed (0 once it is
'   finished: the finished car's wheels stay for "#n", "K" and "r"); weight code = 1 when
'   the left weight is above its threshold + 2 when the right one is; error = last error (0, 93,
'   95, 97, 99); LED = dynamic: 1000 idle, 1010 hunting before the first axle, 1020 hunting after
'   it, 1110 car finished; static: 0 waiting for an axle, 5 axle on both scales (may be
'   accepted), 75 axle accepted (remove it), 110 car finished.
' - RS-485 (AddressScan, ActivateNewAddress_New). A card's address is register 301, 0 = a direct
'   link. The scan probes ":999" CR and "::" both get the scan reply: "00 OK" from a card at address
'   0 (AddressScan: a single board on a direct link, "RS232adr0"), otherwise "*<address>" CR from
'   every card on the bus, in address order (AddressScan hands them to the address window).
'   ":<n>" CR selects card n: it answers "<n, 2 digits> OK" (ActivateNewAddress_New: "OK" = 1) and
'   takes all further commands; no card n: no reply (0, no response), the card in use stays.
'   A card at address 0 answers any ":<n>".
'   --bus 3,5,7 plays a bus of cards at these addresses on the one link, each with its own
'   registers, weighing mode and load file, the --load name with "_<address>" before the extension
'   (LCIC4CH_load_3.txt); a card is on the bus while its load file exists (delete it to take the
'   card off, write it to put it back). No card answers anything before one is selected.
' - "P" = board lock password (Get_PARAM_LOCK_PW_From_board). Reply "P=<word>", "P=_____" when
'   no password is set (--password).
' - Read_Filters: the filter of channel ch is register ch*1000+23, read with "R<ch>023".
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Threading

Module Program
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ReadOnly ModeNames() As String = {"", "Fill-mode", "Cow-mode", "Wim-mode", "CAW-mode", "CHW-mode", "Catch-mode", "Sort-mode"}
    ReadOnly Versions() As String = {"", "1.250", "2.100", "3.128", "4.310", "5.250", "6.050", "7.120"}
    ReadOnly Units() As String = {"g", "kg", "ton", "oz", "lb"}
    ' Initial registers of a calibrated card; ChannelRegs stand for each channel at ch*1000 + n.
    Const ChannelRegs As String = "1=2 2=1 3=2000 4=1000 5=12 6=100000 7=0.01 8=31524 9=1 11=1030 23=100 25=0 42=20 44=0.5 47=0 48=-10 49=15 50=5 130=0 208=50 209=10 210=1 316=1 330=50 332=10 334=0"
    Const GlobalRegs As String = "0=0 20=105 21=2 22=11 26=0 31=2 32=1 33=2000 34=1000 35=12 36=100000 37=0.01 38=31524 39=1 41=1030 " &
        "101=0 102=0 103=0 104=0 111=0 112=0 113=0 114=0 115=115200 116=0 121=0 140=1 190=12345 301=0 303=500 304=0 309=0 312=0 315=1 317=0 " &
        "321=100 323=20 329=170 331=0 333=0 356=4 357=1000 358=100 359=1000 360=5000 361=1 363=112 364=170 365=0 810=500 811=100 812=200 " &
        "813=100 820=500 821=100 822=200 823=100 939=0 940=0 941=30 945=30 965=12345 968=0 971=10 972=5 973=100 974=0 1068=0 1201=10 1211=10"
    ' A Fill card (type 1) also holds its filling parameters, the setpoints within its maximum load (register 1004).
    Const FillRegs As String = "1080=3000 1081=1 1082=1 1083=1 1084=1 1085=15 1086=20 1087=10 1088=10 1091=10 1094=3 1095=0 1096=1 1097=10 " &
        "1098=1 1099=500 1100=1500 1101=1000 1102=500 1103=800 1116=3000 1117=1"

    Class Wheel
        Public Side As String, W As Double, Spd As Double, Md As String
    End Class

    Dim CardType As Integer = 3, VersionNo As String = "", LoadFile As String = "LCIC4CH_load.txt", PassWord As String = "_____"
    Dim Regs As New Dictionary(Of Integer, Single)
    ' The bus (--bus): each card's registers and load file by its first address; the selected card's are Regs and LoadFile.
    Dim BusRegs As New SortedList(Of Integer, Dictionary(Of Integer, Single)), BusLoad As New Dictionary(Of Integer, String), Bus As String = ""
    Dim CardMode As New Dictionary(Of Dictionary(Of Integer, Single), String)   ' the weighing mode of each card of the bus
    Dim InBytes As New BlockingCollection(Of Integer)
    Dim Held As Integer = -3, AtEnd As Boolean
    Dim Out As Stream
    Dim Clock As Stopwatch = Stopwatch.StartNew()
    Dim Chan As Integer = 1, Mode As String = "", Hunting As Boolean, CarDone As Boolean, CarOpen As Boolean
    Dim StLed As Integer, LastErr As Integer
    Dim AD(4) As Double, ManZero(4) As Double, HasManZero(4) As Boolean
    Dim Inputs As String = "00000000", Outputs As Char() = "00000000".ToCharArray()
    Dim OnScale(2) As Boolean, Peak(2) As Double, TOn(2) As Long
    Dim Wheels As New List(Of Wheel)

    Sub Main(args As String())
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--type" : CardType = CInt(args(i + 1))
                Case "--version" : VersionNo = args(i + 1)
                Case "--load" : LoadFile = args(i + 1)
                Case "--password" : PassWord = args(i + 1)
                Case "--bus" : Bus = args(i + 1)
            End Select
        Next
        If VersionNo = "" Then VersionNo = Versions(CardType)
        For Each p In (GlobalRegs & If(CardType = 1, " " & FillRegs, "")).Split(" "c)
            Regs(CInt(p.Split("="c)(0))) = Single.Parse(p.Split("="c)(1), Inv)
        Next
        For ch = 1 To 4
            For Each p In ChannelRegs.Split(" "c)
                Regs(ch * 1000 + CInt(p.Split("="c)(0))) = Single.Parse(p.Split("="c)(1), Inv)
            Next
            Regs(ch * 1000 + 24) = Pack3("Ch" & ch)
        Next
        Regs(966) = Pack3("SIM") : Regs(967) = Pack3("001") : Regs(1066) = Regs(966) : Regs(1067) = Regs(967)
        For Each a In Bus.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            BusRegs(CInt(a)) = New Dictionary(Of Integer, Single)(Regs)
            BusRegs(CInt(a))(301) = CInt(a)
            BusLoad(CInt(a)) = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(LoadFile)), Path.GetFileNameWithoutExtension(LoadFile) & "_" & a & Path.GetExtension(LoadFile))
        Next
        If BusRegs.Count > 0 Then Regs = Nothing
        Out = Console.OpenStandardOutput()
        Dim reader As New Thread(AddressOf ReadInput) With {.IsBackground = True}
        reader.Start()

        Dim pendingW As Integer = -1, afterRead As Boolean
        Do
            Dim b = NextByte(-1)
            If b < 0 Then Exit Do
            Dim c = ChrW(b)
            If c = vbLf Then Continue Do
            If pendingW >= 0 Then
                ' After a "W<n>" header the next CR-terminated line is the value, whatever it starts with.
                Dim v = If(c = vbCr, "", c & ReadLine())
                Dim f As Single
                If Single.TryParse(v, NumberStyles.Float, Inv, f) Then Regs(pendingW) = f
                Reply(v & If(pendingW = 10298, " ok", " OK"))
                pendingW = -1
                Continue Do
            End If
            If c = vbCr Then Continue Do
            If c <> ":"c AndAlso (Regs Is Nothing OrElse Not OnBus(Regs)) Then Continue Do   ' no card selected, or it left the bus
            Dim stray = afterRead
            afterRead = False
            Select Case c
                Case "R"c, "W"c, "#"c
                    Dim t = ReadLine().Trim(), n As Integer
                    If Not Integer.TryParse(t, n) Then Continue Do
                    Refresh()
                    If c = "R"c Then
                        Reply(t & " " & If(Regs.ContainsKey(n), Fmt(Regs(n)), "-1.797693e+308"))
                        afterRead = True
                    ElseIf c = "W"c Then
                        Reply(t)
                        pendingW = n
                    Else
                        Reply(WheelText(n))
                    End If
                Case ":"c
                    Dim nb = NextByte(-1)
                    If nb < 0 Then Exit Do
                    Dim cards = If(BusRegs.Count > 0, BusRegs.Values.Where(AddressOf OnBus).OrderBy(Function(r) r(301)).ToList(), New List(Of Dictionary(Of Integer, Single)) From {Regs})
                    Dim n As Integer, sel = cards.FirstOrDefault(Function(r) r(301) = 0), t = If(nb = AscW(":"c) OrElse nb = 13, "", ChrW(nb) & ReadLine())
                    If nb = AscW(":"c) OrElse t = "999" Then
                        If sel IsNot Nothing Then Reply("00 OK") Else Reply(String.Concat(cards.Select(Function(r) "*" & r(301) & vbCr)), "")
                    ElseIf Integer.TryParse(t, n) Then
                        If sel Is Nothing Then sel = cards.FirstOrDefault(Function(r) r(301) = n)
                        If sel IsNot Nothing Then
                            If Regs IsNot Nothing Then CardMode(Regs) = Mode
                            Mode = If(CardMode.ContainsKey(sel), CardMode(sel), "") : Hunting = Hunting And sel Is Regs
                            Regs = sel : LoadFile = If(BusRegs.Count > 0, BusLoad(BusRegs.Keys(BusRegs.IndexOfValue(sel))), LoadFile)
                            Reply(n.ToString("00") & " OK")
                        End If
                    End If
                Case Else
                    If stray AndAlso "0123456789-.".IndexOf(c) >= 0 Then
                        ' A number line right after an "R" request (005 sends "R356" CR "2" CR through
                        ' its write routine) is echoed, not taken as a channel digit. Its first
                        ' character may come alone, 13 ms ahead of the rest.
                        Dim nb = NextByte(40)
                        If nb = 13 OrElse (nb >= 0 AndAlso "0123456789-.eE+".IndexOf(ChrW(nb)) >= 0) Then
                            Reply(c & If(nb = 13, "", ChrW(nb) & ReadLine()))
                            Continue Do
                        End If
                        If nb <> -2 Then Held = nb
                    End If
                    Refresh()
                    DoCommand(c)
            End Select
        Loop
    End Sub

    Sub ReadInput()
        Dim inp = Console.OpenStandardInput(), buf(255) As Byte
        Do
            Dim n = inp.Read(buf, 0, buf.Length)
            If n <= 0 Then Exit Do
            For i = 0 To n - 1
                InBytes.Add(buf(i))
            Next
        Loop
        InBytes.Add(-1)
    End Sub

    ''' <summary>Next input byte; -1 at the end of input, -2 when none came within ms (-1 = wait).</summary>
    Function NextByte(ms As Integer) As Integer
        Dim b As Integer
        If Held <> -3 Then
            b = Held : Held = -3
            Return b
        End If
        If AtEnd Then Return -1
        If Not InBytes.TryTake(b, ms) Then Return -2
        If b = -1 Then AtEnd = True
        Return b
    End Function

    ''' <summary>The rest of a line up to CR; LF characters are dropped.</summary>
    Function ReadLine() As String
        Dim s As New Text.StringBuilder
        Do
            Dim b = NextByte(-1)
            If b < 0 OrElse b = 13 Then Return s.ToString()
            If b <> 10 Then s.Append(ChrW(b))
        Loop
    End Function

    Sub Reply(s As String, Optional sEnd As String = vbCr)
        Dim bytes = Text.Encoding.ASCII.GetBytes(s & sEnd)
        Out.Write(bytes, 0, bytes.Length)
        Out.Flush()
    End Sub

    ''' <summary>True for the one card, or a card of the bus whose load file exists.</summary>
    Function OnBus(r As Dictionary(Of Integer, Single)) As Boolean
        Return BusRegs.Count = 0 OrElse File.Exists(BusLoad(BusRegs.Keys(BusRegs.IndexOfValue(r))))
    End Function

    Function Reg(n As Integer) As Double
        Dim v As Single
        If Regs.TryGetValue(n, v) Then Return v
        Return 0
    End Function

    Function Fmt(v As Double) As String
        Return v.ToString("0.000000e+00", Inv)
    End Function

    Function Pack3(s As String) As Single
        Dim v = 0
        For Each ch In s
            v = v * 256 + AscW(ch)
        Next
        Return v
    End Function

    ''' <summary>Reads the load file, then follows the wheels and the static display state.</summary>
    Sub Refresh()
        Dim lines() As String = {}
        Try
            If File.Exists(LoadFile) Then lines = File.ReadAllLines(LoadFile)
        Catch ex As IOException
        End Try
        For ch = 1 To 4
            Dim v As Double
            Dim words = If(lines.Length >= ch, lines(ch - 1).Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries), New String() {})
            AD(ch) = If(words.Length > 0 AndAlso Double.TryParse(words(0), NumberStyles.Float, Inv, v), v, Reg(ch * 1000 + 6))
        Next
        If lines.Length >= 5 AndAlso lines(4).Trim().Length >= 8 Then Inputs = lines(4).Trim().Substring(0, 8)
        If Hunting AndAlso Mode <> "" AndAlso Not IsStatic() Then
            For ch = 1 To 2
                Dim w = Weight(ch)
                If w > Reg(ch * 1000 + 42) Then
                    If Not OnScale(ch) Then
                        OnScale(ch) = True : Peak(ch) = w : TOn(ch) = Clock.ElapsedMilliseconds
                    End If
                    Peak(ch) = Math.Max(Peak(ch), w)
                ElseIf OnScale(ch) Then
                    OnScale(ch) = False
                    AddWheel(ch, Peak(ch), Clock.ElapsedMilliseconds - TOn(ch), "D")
                End If
            Next
        End If
        If IsStatic() Then
            If StLed = 75 AndAlso WgtCode() = 0 Then StLed = 0
            If StLed = 0 OrElse StLed = 5 Then StLed = If(WgtCode() = 3, 5, 0)
        End If
    End Sub

    Function IsStatic() As Boolean
        Return Mode <> "" AndAlso Inputs.Substring(1, 1) = "1"
    End Function

    Function ResStep(ch As Integer) As Double
        Dim i = CInt(Reg(ch * 1000 + 5))
        If i < 0 OrElse i > 17 Then Return 1
        Return If(i Mod 3 = 0, 1, If(i Mod 3 = 1, 2, 5)) * 10 ^ (i \ 3 - 4)
    End Function

    Function Weight(ch As Integer) As Double
        Dim zero = If(HasManZero(ch), ManZero(ch), Reg(ch * 1000 + 6))
        Return (AD(ch) - zero) * Reg(ch * 1000 + 7) * ResStep(ch)
    End Function

    ''' <summary>1 when the left weight is above its threshold, plus 2 when the right one is.</summary>
    Function WgtCode() As Integer
        Return If(Weight(1) > Reg(1042), 1, 0) + If(Weight(2) > Reg(2042), 2, 0)
    End Function

    ''' <summary>A weight as text with the decimals of channel 1's resolution.</summary>
    Function WText(w As Double) As String
        Return w.ToString("F" & Math.Max(0, 4 - CInt(Reg(1005)) \ 3), Inv)
    End Function

    Sub AddWheel(ch As Integer, w As Double, ms As Double, md As String)
        Dim spd = If(ms > 0, Reg(ch * 1000 + 44) / ms * 1000 * If(Reg(365) = 0, 3.6, 2.236936), 0)
        Wheels.Add(New Wheel With {.Side = If(ch = 1, "L", "R"), .W = w, .Spd = spd, .Md = md})
    End Sub

    Function WheelText(n As Integer) As String
        If n < 1 OrElse n > Wheels.Count Then Return "#" & n & "__-1__"
        Dim wh = Wheels(n - 1)
        Return "#" & wh.Side & "_" & ((n + 1) \ 2).ToString("0000") & "_" & wh.Md & "_" & WText(wh.W) & "_" & wh.Spd.ToString("0.0", Inv) & "_0"
    End Function

    Function SideSum(side As String, first As Integer, last As Integer) As Double
        Dim s As Double
        For i = first To Math.Min(last, Wheels.Count - 1)
            If Wheels(i).Side = side Then s += Wheels(i).W
        Next
        Return s
    End Function

    Sub DoCommand(c As Char)
        Select Case c
            Case "V"c : Reply(If(Mode = "", "LCIC-4CH-V" & VersionNo, Mode))
            Case "~"c : Reply("LCIC-4CH-V" & VersionNo)
            Case "x"c
                If Mode = "" Then
                    Reply("ms=" & Clock.ElapsedMilliseconds)
                Else
                    Reply("Exit from " & Mode)
                    Mode = "" : Hunting = False
                End If
            Case "w"c
                Mode = ModeNames(CardType) : Hunting = False
                Reply("w")
            Case "t"c, "s"c, "/"c, ")"c : Reply(c)
            Case "l"c : Reply(If(Mode = "", "l", "L=" & Wheels.Count))
            Case "?"c : Reply(Fmt(Weight(Chan)))
            Case "<"c : Reply(CStr(CLng(AD(Chan))))
            Case "!"c : Reply(Fmt(Weight(1)) & vbCr & Fmt(Weight(2)) & vbCr)
            Case "0"c : Reply(CStr(Chan), "")
            Case "1"c To "4"c
                Chan = AscW(c) - 48
                Reply(CStr(Chan), "")
            Case "A"c To "H"c, "a"c To "h"c
                Outputs(8 - ((AscW(c) Or 32) - 96)) = If(c < "a"c, "0"c, "1"c)
                If Mode = "" Then Reply(New String(Outputs))
            Case "O"c : Reply(New String(Outputs))
            Case "I"c : Reply(Inputs)
            Case "P"c : Reply("P=" & PassWord)
            Case "S"c, "["c, "]"c
                Reply(c)
                If Mode = "" Then
                    ' Store and restart: the registers stay, the working state starts afresh.
                    If c = "S"c Then Chan = 1 : Hunting = False : Array.Clear(HasManZero, 0, 5)
                ElseIf Hunting Then
                    For ch = 1 To 2
                        If c = "S"c OrElse c = If(ch = 1, "["c, "]"c) Then
                            AddWheel(ch, Reg(800 + 10 * ch), Reg(801 + 10 * ch) + Reg(802 + 10 * ch) + Reg(803 + 10 * ch), "D")
                        End If
                    Next
                End If
            Case "z"c
                Dim lim = Reg(Chan * 1000 + 330)
                If lim > 0 AndAlso Math.Abs((AD(Chan) - Reg(Chan * 1000 + 6)) * Reg(Chan * 1000 + 7) * ResStep(Chan)) > lim Then
                    Reply("rejectedz")
                Else
                    ManZero(Chan) = AD(Chan) : HasManZero(Chan) = True
                    Reply("honoredz")
                End If
            Case "Z"c
                HasManZero(Chan) = False
                Reply("Z")
            Case "_"c : Reply(If(HasManZero(Chan), "M", "C") & vbCr & "_")
            Case "v"c
                Hunting = Not Hunting
                LastErr = 0
                If Hunting Then
                    Wheels.Clear() : OnScale(1) = False : OnScale(2) = False : CarDone = False
                Else
                    CarDone = True
                End If
                Reply(If(Hunting, "v->On", "v->Off"))
            Case "{"c
                If Not IsStatic() Then
                    Reply("OK {")
                ElseIf StLed = 75 Then
                    LastErr = 97 : Reply("Err 97 {")
                ElseIf WgtCode() <> 3 Then
                    LastErr = 99 : Reply("Err 99 {")
                Else
                    If Not CarOpen Then Wheels.Clear() : CarOpen = True
                    AddWheel(1, Weight(1), 0, "S") : AddWheel(2, Weight(2), 0, "S")
                    LastErr = 0 : StLed = 75
                    Reply("OK {")
                End If
            Case "}"c
                If Not IsStatic() Then
                    Reply("}")
                ElseIf WgtCode() <> 0 Then
                    LastErr = 95 : Reply("} Err=95")
                ElseIf Not CarOpen Then
                    LastErr = 93 : Reply("} Err=93")
                Else
                    CarOpen = False : StLed = 110 : LastErr = 0
                    Reply("}")
                End If
            Case "&"c
                Dim led = StLed
                If Not IsStatic() Then led = If(Hunting, If(Wheels.Count >= 2, 1020, 1010), If(CarDone, 1110, 1000))
                Reply("&" & If(CarOpen OrElse Hunting, Wheels.Count, 0) & " " & WgtCode() & " " & LastErr & " " & led)
            Case "K"c
                Dim l As Double = SideSum("L", 0, Wheels.Count), r As Double = SideSum("R", 0, Wheels.Count), t As Double = l + r, spd As Double
                For Each wh In Wheels
                    spd += wh.Spd / Wheels.Count
                Next
                Reply("K" & vbCr & "T: " & WText(t) & " " & Units(CInt(Reg(1002)) Mod 5) & vbCr &
                      "L: " & WText(l) & " (" & If(t = 0, 0, CInt(100 * l / t)) & "%)" & vbCr &
                      "R: " & WText(r) & " (" & If(t = 0, 0, CInt(100 * r / t)) & "%) AVG SPD: " & spd.ToString("0.0", Inv) & If(Reg(365) = 0, " km/h", " mph"))
            Case "r"c
                Dim s = "r" & vbCr
                For a = 1 To Wheels.Count \ 2
                    s &= "#" & a & " " & WText(SideSum("L", 2 * a - 2, 2 * a - 1)) & " " & WText(SideSum("R", 2 * a - 2, 2 * a - 1)) & " " &
                         ((Wheels(2 * a - 2).Spd + Wheels(2 * a - 1).Spd) / 2).ToString("0.0", Inv) & " 0" & vbLf
                Next
                Reply(s & "Car T: " & WText(SideSum("L", 0, Wheels.Count) + SideSum("R", 0, Wheels.Count)))
        End Select
    End Sub
End Module
