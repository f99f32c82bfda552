Imports System.IO
Imports System.Math
Imports System.Globalization

''' <summary>
''' The measured reversals: their conversion to frequency and level, the two-point moving average
''' with its tip and Q10, the .out file that SavePRISARENResults writes and ReadOutputFile reads,
''' and the double regression.
''' </summary>
Partial Public Class OlFun

    ''' <summary>
    ''' First line of every .out file. ReadOutFileData refuses a file that does not start with it.
    ''' </summary>
    Private Const OutFileHeader As String = "Output data of PRISAREN software"

    ''' <summary>
    ''' What TwoPointMovingAverage finds on the moving-average curve. Points is the number of
    ''' moving-average points, held in OutDataFTPMA and OutDataLTPMA at indexes 1 to Points. When
    ''' Q10Available is False, Q10LowF and Q10HighF are 0.
    ''' </summary>
    Public Structure TPMATip
        Public Points As Integer
        Public TipF As Double
        Public TipL As Double
        Public Q10Available As Boolean
        Public Q10LowF As Double
        Public Q10HighF As Double
    End Structure

    ''' <summary>
    ''' Turns the reversals in OutDataFFFF and OutDataLLLL (indexes 1 to Counter, index 0 unused)
    ''' into OutDataF, the masker's centre frequency in Hz, and OutDataL, the masker's level in dB
    ''' SPL, at the same indexes. Counter is the upper bound of OutDataFFFF, which ResponseBox's
    ''' ReDim Preserve keeps at its Counter.
    ''' The frequency uses ResponseBox's mapping of the play cursor: with P = SamplingRate *
    ''' NoiseDuration + npts sample positions, f = 2 ^ (log2 LFrequency + t / P * log2(HFrequency /
    ''' LFrequency)) for an upward sweep, and t replaced by P - t for a downward one. The level is
    ''' ResponseBox's real-time formula for a volume V in hundredths of a dB:
    ''' L = -(V / (-100) + 12 - 20 * Log10(MeasuredVoltage / UZero)).
    ''' </summary>
    Public Sub ConvertLandF()

        Dim Counter As Integer = UBound(PRISAREN_MAIN.OutDataFFFF)
        ' Declared as Integer as in ResponseBox, so the span is rounded the same way there and here.
        Dim PositionOfLongestSignal As Integer = PRISAREN_MAIN.SamplingRate * PRISAREN_MAIN.NoiseDuration + NoiseGeneration.npts
        Dim LOGLMAX As Double = Log(PRISAREN_MAIN.LFrequency, 2)
        Dim LOGHMIN As Double = Log(PRISAREN_MAIN.HFrequency / PRISAREN_MAIN.LFrequency, 2)
        Dim DBOfFullOutput As Double = 20 * Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero)

        ReDim PRISAREN_MAIN.OutDataF(Counter)
        ReDim PRISAREN_MAIN.OutDataL(Counter)

        For i As Integer = 1 To Counter
            Dim t As Double = PRISAREN_MAIN.OutDataFFFF(i)
            If PRISAREN_MAIN.CentreFDirection = True Then
                PRISAREN_MAIN.OutDataF(i) = 2 ^ (LOGLMAX + t / PositionOfLongestSignal * LOGHMIN)
            Else
                PRISAREN_MAIN.OutDataF(i) = 2 ^ (LOGLMAX + (PositionOfLongestSignal - t) / PositionOfLongestSignal * LOGHMIN)
            End If
            PRISAREN_MAIN.OutDataL(i) = (-1) * (PRISAREN_MAIN.OutDataLLLL(i) / (-100) + 12 - DBOfFullOutput)
        Next

    End Sub

    ''' <summary>
    ''' The one computation of the two-point moving average, its tip and Q10, used by the PTC
    ''' window, SavePRISARENResults and DoubleRegression. It needs no window.
    ''' From the reversals 1 to N in OutDataF and OutDataL it fills OutDataFTPMA and OutDataLTPMA
    ''' at indexes 1 to N - 1 (index 0 unused): point i is the arithmetic mean of reversals i and
    ''' i + 1, in Hz and in dB. The tip is the first moving-average point with the lowest level.
    ''' Q10: going down and up in frequency from the tip (the points taken in order of frequency),
    ''' the curve's first crossing of tip level + 10 dB is found on each side by linear
    ''' interpolation in Hz between the two points around it. Q10TPMA = tip frequency / (upper
    ''' crossing - lower crossing). When either side never reaches tip + 10 dB, Q10TPMA is 0,
    ''' which means "not available". With fewer than two reversals there is no moving average:
    ''' Points is 0, the tip is 0 Hz and 0 dB, and Q10TPMA is 0.
    ''' </summary>
    Public Function TwoPointMovingAverage() As TPMATip

        Dim Result As New TPMATip
        Dim N As Integer = Min(UBound(PRISAREN_MAIN.OutDataF), UBound(PRISAREN_MAIN.OutDataL))
        Dim M As Integer = Max(N - 1, 0)

        ReDim PRISAREN_MAIN.OutDataFTPMA(M)
        ReDim PRISAREN_MAIN.OutDataLTPMA(M)
        Result.Points = M
        PRISAREN_MAIN.Q10TPMA = 0
        If M = 0 Then Return Result

        For i As Integer = 1 To M
            PRISAREN_MAIN.OutDataFTPMA(i) = (PRISAREN_MAIN.OutDataF(i) + PRISAREN_MAIN.OutDataF(i + 1)) / 2
            PRISAREN_MAIN.OutDataLTPMA(i) = (PRISAREN_MAIN.OutDataL(i) + PRISAREN_MAIN.OutDataL(i + 1)) / 2
        Next

        Dim TipIndex As Integer = 1
        For i As Integer = 2 To M
            If PRISAREN_MAIN.OutDataLTPMA(i) < PRISAREN_MAIN.OutDataLTPMA(TipIndex) Then TipIndex = i
        Next
        Result.TipF = PRISAREN_MAIN.OutDataFTPMA(TipIndex)
        Result.TipL = PRISAREN_MAIN.OutDataLTPMA(TipIndex)

        ' The points in order of frequency: an upward sweep stores them rising in frequency, a
        ' downward one falling, and a file may hold either.
        Dim SortedF(M - 1), SortedL(M - 1) As Double
        Dim Order(M - 1) As Integer
        For i As Integer = 0 To M - 1
            SortedF(i) = PRISAREN_MAIN.OutDataFTPMA(i + 1)
            Order(i) = i + 1
        Next
        Array.Sort(SortedF, Order)
        Dim TipPosition As Integer
        For i As Integer = 0 To M - 1
            SortedL(i) = PRISAREN_MAIN.OutDataLTPMA(Order(i))
            If Order(i) = TipIndex Then TipPosition = i
        Next

        Dim Target As Double = Result.TipL + 10
        Dim LowFound, HighFound As Boolean
        ' Every point between the tip and the crossing is below Target, so the level difference
        ' used for the interpolation is never 0.
        For j As Integer = TipPosition - 1 To 0 Step -1
            If SortedL(j) >= Target Then
                Result.Q10LowF = SortedF(j + 1) + (Target - SortedL(j + 1)) * (SortedF(j) - SortedF(j + 1)) / (SortedL(j) - SortedL(j + 1))
                LowFound = True
                Exit For
            End If
        Next
        For j As Integer = TipPosition + 1 To M - 1
            If SortedL(j) >= Target Then
                Result.Q10HighF = SortedF(j - 1) + (Target - SortedL(j - 1)) * (SortedF(j) - SortedF(j - 1)) / (SortedL(j) - SortedL(j - 1))
                HighFound = True
                Exit For
            End If
        Next

        If LowFound And HighFound AndAlso Result.Q10HighF > Result.Q10LowF Then
            Result.Q10Available = True
            PRISAREN_MAIN.Q10TPMA = Result.TipF / (Result.Q10HighF - Result.Q10LowF)
        Else
            Result.Q10LowF = 0
            Result.Q10HighF = 0
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Writes the run to Output_data\&lt;Subject&gt;\&lt;Subject&gt;_&lt;Ear&gt;_&lt;SignalFrequency&gt;Hz_&lt;yyyyMMdd_HHmmss&gt;.out
    ''' under ApplicationRootDirectory and sets OutTextFileName to its full path. Lines 0 to 21
    ''' follow the .in file (header "Output data of PRISAREN software", HeadphonesEmits, Voltage,
    ''' SamplingRate, MeasuredVoltage, Subject, Ear, SignalFrequency, SignalDuration, isi,
    ''' SignalLevel, LFrequency, HFrequency, NoiseDuration, Bandwidth or "ERB", "Upward" or
    ''' "Downward", NoiseRate, InitialNoiseLevel, the noise section line, "True" or "False", and
    ''' two noise values). Then "Results Section", the date and time (yyyy-MM-dd HH:mm:ss), the tip
    ''' frequency (Hz) and level (dB SPL) of the two-point moving average, Q10TPMA (0 when not
    ''' available), the number of reversals N, a header line, N lines "frequency TAB level" in
    ''' Hz and dB SPL, and "End of Output file". Numbers use the invariant culture (a dot).
    ''' </summary>
    Public Sub SavePRISARENResults()

        Dim Tip As TPMATip = TwoPointMovingAverage()
        Dim N As Integer = Min(UBound(PRISAREN_MAIN.OutDataF), UBound(PRISAREN_MAIN.OutDataL))
        Dim Dt As Date = DateTime.Now
        Dim OutputDataFormated(29 + N) As String

        OutputDataFormated(0) = OutFileHeader
        OutputDataFormated(1) = OutNumber(PRISAREN_MAIN.HeadphonesEmits)
        OutputDataFormated(2) = OutNumber(PRISAREN_MAIN.Voltage)
        OutputDataFormated(3) = OutNumber(PRISAREN_MAIN.SamplingRate)
        OutputDataFormated(4) = OutNumber(PRISAREN_MAIN.MeasuredVoltage)
        OutputDataFormated(5) = PRISAREN_MAIN.Subject
        OutputDataFormated(6) = PRISAREN_MAIN.Ear
        OutputDataFormated(7) = OutNumber(PRISAREN_MAIN.SignalFrequency)
        OutputDataFormated(8) = OutNumber(PRISAREN_MAIN.SignalDuration)
        OutputDataFormated(9) = OutNumber(PRISAREN_MAIN.isi)
        OutputDataFormated(10) = OutNumber(PRISAREN_MAIN.SignalLevel)
        OutputDataFormated(11) = OutNumber(PRISAREN_MAIN.LFrequency)
        OutputDataFormated(12) = OutNumber(PRISAREN_MAIN.HFrequency)
        OutputDataFormated(13) = OutNumber(PRISAREN_MAIN.NoiseDuration)
        If PRISAREN_MAIN.ERBAsBandwidth Then
            OutputDataFormated(14) = "ERB"
        Else
            OutputDataFormated(14) = OutNumber(PRISAREN_MAIN.Bandwidth)
        End If
        If PRISAREN_MAIN.CentreFDirection = True Then
            OutputDataFormated(15) = "Upward"
        Else
            OutputDataFormated(15) = "Downward"
        End If
        OutputDataFormated(16) = OutNumber(PRISAREN_MAIN.NoiseRate)
        OutputDataFormated(17) = OutNumber(PRISAREN_MAIN.InitialNoiseLevel)
        ' The noise section: cut-off and total level for low-pass noise, the TEN level and 0 for
        ' TEN, and the stored low-pass values when there is no additional noise.
        If PRISAREN_MAIN.LowPassNoisePresent Then
            OutputDataFormated(18) = "Low Pass Noise Parameters Section"
            OutputDataFormated(19) = "True"
            OutputDataFormated(20) = OutNumber(PRISAREN_MAIN.LBNCutOffFrequency)
            OutputDataFormated(21) = OutNumber(PRISAREN_MAIN.LBNTotalLevel)
        ElseIf PRISAREN_MAIN.TENSPLNoisePresent Then
            OutputDataFormated(18) = "TEN (SPL) Noise Parameters Section"
            OutputDataFormated(19) = "True"
            OutputDataFormated(20) = OutNumber(PRISAREN_MAIN.TENSPLLevel)
            OutputDataFormated(21) = "0"
        Else
            OutputDataFormated(18) = "Noise Section: No additional noise"
            OutputDataFormated(19) = "False"
            OutputDataFormated(20) = OutNumber(PRISAREN_MAIN.LBNCutOffFrequency)
            OutputDataFormated(21) = OutNumber(PRISAREN_MAIN.LBNTotalLevel)
        End If

        OutputDataFormated(22) = "Results Section"
        OutputDataFormated(23) = Dt.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        OutputDataFormated(24) = OutNumber(Tip.TipF)
        OutputDataFormated(25) = OutNumber(Tip.TipL)
        OutputDataFormated(26) = OutNumber(PRISAREN_MAIN.Q10TPMA)
        OutputDataFormated(27) = OutNumber(N)
        OutputDataFormated(28) = "Reversals: masker centre frequency (Hz) and masker level (dB SPL)"
        For i As Integer = 1 To N
            OutputDataFormated(28 + i) = OutNumber(PRISAREN_MAIN.OutDataF(i)) & vbTab & OutNumber(PRISAREN_MAIN.OutDataL(i))
        Next
        OutputDataFormated(29 + N) = "End of Output file"

        Dim FileName As String = PRISAREN_MAIN.Subject & "_" & PRISAREN_MAIN.Ear & "_" & OutNumber(PRISAREN_MAIN.SignalFrequency) & "Hz_" & Dt.ToString("yyyyMMdd_HHmmss", CultureInfo.InvariantCulture) & ".out"
        PRISAREN_MAIN.OutTextFileName = Path.Combine(OutputDataDirectory(PRISAREN_MAIN.Subject), FileName)
        File.WriteAllLines(PRISAREN_MAIN.OutTextFileName, OutputDataFormated)

    End Sub

    ''' <summary>
    ''' Read Out File: an open dialog in Output_data for .out files. The chosen file goes into
    ''' PRISAREN_MAIN through ReadOutFileData and is shown in the PTC window, titled with the
    ''' file's name. Cancelling, or a file that cannot be read, shows the Trial setup again.
    ''' </summary>
    Public Sub ReadOutputFile()

        Dim LoadDialog As New OpenFileDialog
        LoadDialog.Filter = "PRISAREN output files|*.out"
        LoadDialog.InitialDirectory = OutputDataDirectory("")
        LoadDialog.Title = "Reading a PTC from an .out file"

        If LoadDialog.ShowDialog = DialogResult.OK Then
            Try
                ReadOutFileData(LoadDialog.FileName)
            Catch ex As Exception
                MsgBox("The file " + Path.GetFileName(LoadDialog.FileName) + " cannot be read as a PRISAREN output file.", MsgBoxStyle.OkOnly, "PRISAREN warning message")
                Trial.Show()
                Return
            End Try
            SWPTCCDraw.Show()
            SWPTCCDraw.FirstPlot()
            SWPTCCDraw.Refresh()
        Else
            Trial.Show()
        End If

    End Sub

    ''' <summary>
    ''' Reads a file written by SavePRISARENResults. The trial's parameters (lines 5 to 21) and the
    ''' reversals go into PRISAREN_MAIN (OutDataF and OutDataL at indexes 1 to N), and
    ''' NameOfReadOutFile is set to FileName. HeadphonesEmits, Voltage, SamplingRate and
    ''' MeasuredVoltage (lines 1 to 4) describe the equipment and are not read back, and the tip and
    ''' Q10 lines are not read either: TwoPointMovingAverage computes them again. Everything is
    ''' parsed before anything is stored, so a file that throws leaves PRISAREN_MAIN unchanged.
    ''' </summary>
    Public Sub ReadOutFileData(ByVal FileName As String)

        Dim Lines() As String = File.ReadAllLines(FileName)
        For i As Integer = 0 To Lines.Length - 1
            Lines(i) = Lines(i).Trim
        Next
        If Lines.Length < 30 OrElse Lines(0) <> OutFileHeader OrElse Lines(22) <> "Results Section" Then
            Throw New InvalidDataException(FileName + " is not a PRISAREN output file")
        End If

        Dim Subject As String = Lines(5)
        Dim Ear As String = Lines(6)
        Dim SignalFrequency As Double = InNumber(Lines(7))
        Dim SignalDuration As Double = InNumber(Lines(8))
        Dim isi As Double = InNumber(Lines(9))
        Dim SignalLevel As Double = InNumber(Lines(10))
        Dim LFrequency As Double = InNumber(Lines(11))
        Dim HFrequency As Double = InNumber(Lines(12))
        Dim NoiseDuration As Double = InNumber(Lines(13))
        Dim ERBAsBandwidth As Boolean = (Lines(14) = "ERB")
        Dim Bandwidth As Double = PRISAREN_MAIN.Bandwidth
        If Not ERBAsBandwidth Then Bandwidth = InNumber(Lines(14))
        Dim CentreFDirection As Boolean
        If Lines(15) = "Upward" Then
            CentreFDirection = True
        ElseIf Lines(15) = "Downward" Then
            CentreFDirection = False
        Else
            Throw New InvalidDataException("Unknown sweep direction " + Lines(15))
        End If
        Dim NoiseRate As Double = InNumber(Lines(16))
        Dim InitialNoiseLevel As Double = InNumber(Lines(17))
        ' The first word of the section line chooses the noise, as in Trial's .in loader.
        Dim NoiseWord As String = Lines(18).Split(" "c)(0).ToUpper
        Dim NoisePresent As Boolean = (Lines(19) = "True")
        Dim LowPassNoisePresent As Boolean = NoisePresent And NoiseWord = "LOW"
        Dim TENSPLNoisePresent As Boolean = NoisePresent And NoiseWord = "TEN"
        Dim NoiseValue1 As Double = InNumber(Lines(20))
        Dim NoiseValue2 As Double = InNumber(Lines(21))

        Dim N As Integer = CInt(InNumber(Lines(27)))
        If N < 0 Or Lines.Length < 29 + N Then
            Throw New InvalidDataException(FileName + " holds fewer reversals than it says")
        End If
        Dim F(N), L(N) As Double
        For i As Integer = 1 To N
            Dim Pair() As String = Lines(28 + i).Split(New Char() {ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)
            F(i) = InNumber(Pair(0))
            L(i) = InNumber(Pair(1))
        Next

        PRISAREN_MAIN.Subject = Subject
        PRISAREN_MAIN.Ear = Ear
        PRISAREN_MAIN.SignalFrequency = SignalFrequency
        PRISAREN_MAIN.SignalDuration = SignalDuration
        PRISAREN_MAIN.isi = isi
        PRISAREN_MAIN.SignalLevel = SignalLevel
        PRISAREN_MAIN.LFrequency = LFrequency
        PRISAREN_MAIN.HFrequency = HFrequency
        PRISAREN_MAIN.NoiseDuration = NoiseDuration
        PRISAREN_MAIN.ERBAsBandwidth = ERBAsBandwidth
        PRISAREN_MAIN.Bandwidth = Bandwidth
        PRISAREN_MAIN.CentreFDirection = CentreFDirection
        PRISAREN_MAIN.NoiseRate = NoiseRate
        PRISAREN_MAIN.InitialNoiseLevel = InitialNoiseLevel
        PRISAREN_MAIN.LowPassNoisePresent = LowPassNoisePresent
        PRISAREN_MAIN.TENSPLNoisePresent = TENSPLNoisePresent
        If TENSPLNoisePresent Then
            PRISAREN_MAIN.TENSPLLevel = NoiseValue1
        Else
            PRISAREN_MAIN.LBNCutOffFrequency = NoiseValue1
            PRISAREN_MAIN.LBNTotalLevel = NoiseValue2
        End If
        PRISAREN_MAIN.OutDataF = F
        PRISAREN_MAIN.OutDataL = L
        PRISAREN_MAIN.NameOfReadOutFile = FileName

    End Sub

    ''' <summary>
    ''' Fits the regression lines with DoubleRegressionFit, then shows the PTC window again with
    ''' the two lines drawn.
    ''' </summary>
    Public Sub DoubleRegression()

        DoubleRegressionFit()
        SWPTCCDraw.Show()
        SWPTCCDraw.RegressionPlot()
        SWPTCCDraw.Refresh()

    End Sub

    ''' <summary>
    ''' The math of DoubleRegression, without a window. The moving-average points of
    ''' TwoPointMovingAverage with a frequency below the tip's go into LowerF and LowerL, those
    ''' above it into UpperF and UpperL (0-based; the tip itself is in neither). On each side a
    ''' straight line is fitted by least squares to the level against log10 of the frequency,
    ''' since the PTC window's frequency axis is logarithmic: L = Slope * log10(f) + Intercept, the
    ''' slope in dB per decade. LSlope, LIntercept and LrPearson (Pearson's r) describe the lower
    ''' side, RSlope, RIntercept and RrPearson the upper side. A side with fewer than two points, or
    ''' with all its points at one frequency, gets 0 for all three; r is also 0 when the levels of
    ''' a side are all equal. MainInterceptF (Hz) and MainInterceptL (dB SPL) are the crossing of
    ''' the two lines, 10 ^ ((RIntercept - LIntercept) / (LSlope - RSlope)) and the level there.
    ''' Returns True when both lines were fitted and cross; otherwise both crossing values are 0.
    ''' </summary>
    Public Function DoubleRegressionFit() As Boolean

        Dim Tip As TPMATip = TwoPointMovingAverage()
        Dim LowerCount, UpperCount As Integer
        For i As Integer = 1 To Tip.Points
            If PRISAREN_MAIN.OutDataFTPMA(i) < Tip.TipF Then LowerCount += 1
            If PRISAREN_MAIN.OutDataFTPMA(i) > Tip.TipF Then UpperCount += 1
        Next
        ReDim PRISAREN_MAIN.LowerF(LowerCount - 1)
        ReDim PRISAREN_MAIN.LowerL(LowerCount - 1)
        ReDim PRISAREN_MAIN.UpperF(UpperCount - 1)
        ReDim PRISAREN_MAIN.UpperL(UpperCount - 1)
        LowerCount = 0
        UpperCount = 0
        For i As Integer = 1 To Tip.Points
            If PRISAREN_MAIN.OutDataFTPMA(i) < Tip.TipF Then
                PRISAREN_MAIN.LowerF(LowerCount) = PRISAREN_MAIN.OutDataFTPMA(i)
                PRISAREN_MAIN.LowerL(LowerCount) = PRISAREN_MAIN.OutDataLTPMA(i)
                LowerCount += 1
            End If
            If PRISAREN_MAIN.OutDataFTPMA(i) > Tip.TipF Then
                PRISAREN_MAIN.UpperF(UpperCount) = PRISAREN_MAIN.OutDataFTPMA(i)
                PRISAREN_MAIN.UpperL(UpperCount) = PRISAREN_MAIN.OutDataLTPMA(i)
                UpperCount += 1
            End If
        Next

        Dim LowerFitted As Boolean = LinearRegression(PRISAREN_MAIN.LowerF, PRISAREN_MAIN.LowerL, PRISAREN_MAIN.LSlope, PRISAREN_MAIN.LIntercept, PRISAREN_MAIN.LrPearson)
        Dim UpperFitted As Boolean = LinearRegression(PRISAREN_MAIN.UpperF, PRISAREN_MAIN.UpperL, PRISAREN_MAIN.RSlope, PRISAREN_MAIN.RIntercept, PRISAREN_MAIN.RrPearson)

        PRISAREN_MAIN.MainInterceptF = 0
        PRISAREN_MAIN.MainInterceptL = 0
        If LowerFitted And UpperFitted AndAlso PRISAREN_MAIN.LSlope <> PRISAREN_MAIN.RSlope Then
            Dim X As Double = (PRISAREN_MAIN.RIntercept - PRISAREN_MAIN.LIntercept) / (PRISAREN_MAIN.LSlope - PRISAREN_MAIN.RSlope)
            PRISAREN_MAIN.MainInterceptF = 10 ^ X
            PRISAREN_MAIN.MainInterceptL = PRISAREN_MAIN.LSlope * X + PRISAREN_MAIN.LIntercept
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Least squares line of L against log10(F), as DoubleRegressionFit describes. Returns False,
    ''' with Slope, Intercept and R at 0, when the line is not defined.
    ''' </summary>
    Private Function LinearRegression(ByVal F() As Double, ByVal L() As Double, ByRef Slope As Double, ByRef Intercept As Double, ByRef R As Double) As Boolean

        Slope = 0
        Intercept = 0
        R = 0
        Dim N As Integer = F.Length
        If N < 2 Then Return False

        Dim MeanX, MeanY As Double
        For i As Integer = 0 To N - 1
            MeanX += Log10(F(i))
            MeanY += L(i)
        Next
        MeanX /= N
        MeanY /= N

        Dim Sxx, Sxy, Syy As Double
        For i As Integer = 0 To N - 1
            Dim dx As Double = Log10(F(i)) - MeanX
            Dim dy As Double = L(i) - MeanY
            Sxx += dx * dx
            Sxy += dx * dy
            Syy += dy * dy
        Next
        If Sxx = 0 Then Return False

        Slope = Sxy / Sxx
        Intercept = MeanY - Slope * MeanX
        If Syy > 0 Then R = Sxy / Sqrt(Sxx * Syy)
        Return True

    End Function

    ''' <summary>
    ''' Full path of ApplicationRootDirectory\Output_data, or of its Subject folder when Subject is
    ''' not empty, creating the folders that are missing. It moves down one folder at a time, as
    ''' Trial's SaveInputData does, and leaves the working directory at ApplicationRootDirectory.
    ''' </summary>
    Private Function OutputDataDirectory(ByVal Subject As String) As String

        Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If Not Directory.Exists("Output_data") Then Directory.CreateDirectory("Output_data")
        Directory.SetCurrentDirectory("Output_data")
        If Subject <> "" Then
            If Not Directory.Exists(Subject) Then Directory.CreateDirectory(Subject)
            Directory.SetCurrentDirectory(Subject)
        End If
        Dim FullPath As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        Return FullPath

    End Function

    ''' <summary>
    ''' A number as the .out file holds it: invariant culture, round-trip precision.
    ''' </summary>
    Private Shared Function OutNumber(ByVal Value As Double) As String
        Return Value.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function InNumber(ByVal Text As String) As Double
        Return Double.Parse(Text, CultureInfo.InvariantCulture)
    End Function

End Class
