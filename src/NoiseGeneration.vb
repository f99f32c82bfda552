Imports System.IO
Public Class NoiseGeneration
    ''' <summary>
    ''' Length of every transformed segment in the BekNoise functions, so it must stay a power of
    ''' two for fft; all three use npts/2 as their half length and npts/4 as the hop between
    ''' windows. Arrays are sized 0..npts with index 0 unused. BekNoise_TEN's fixed bin limit of
    ''' 1024 and its zeroed index 1025 match only npts = 2048.
    ''' </summary>
    Public npts As Integer = 2048
    ''' <summary>
    ''' These fields copy PRISAREN_MAIN's values when the form is created. Later changes in PRISAREN_MAIN
    ''' are not seen by code that reads the fields, for example SamplingRate in the info and
    ''' WAV-saving functions and in GenerateBandNoise.
    ''' </summary>
    Dim ApplicationRootDirectory As String = PRISAREN_MAIN.ApplicationRootDirectory
    Dim SamplingRate As Integer = PRISAREN_MAIN.SamplingRate
    Dim LFrequency As Double = PRISAREN_MAIN.LFrequency
    Dim HFrequency As Double = PRISAREN_MAIN.HFrequency
    Dim NoiseDuration As Double = PRISAREN_MAIN.NoiseDuration
    Dim Bandwidth As Double = PRISAREN_MAIN.Bandwidth
    Dim CentreFDirection As Boolean = PRISAREN_MAIN.CentreFDirection
    ''' <summary>
    ''' Set True at the end of every BekNoise function and then overwritten by the info-file
    ''' writer's return value; the entry-point Subs save the WAV only while it is True.
    ''' </summary>
    Dim NoiseReady As Boolean = False 'Indicate, that calculation of noise is done

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Radix-2 transform done in place on a 1-based array, so data(0) is never read and data(2k-1),
    ''' data(2k) hold the real and imaginary parts of point k. An array passed ByVal is still the
    ''' caller's array, so the input is overwritten and the returned reference is that same array.
    ''' With isign -1 the result is not divided by nn; every caller rescales by its peak afterwards,
    ''' so the missing factor does not matter there.
    ''' </summary>
    Function fft(ByVal data() As Double, ByVal nn As Integer, ByVal isign As Integer) As Double()

        'return: FFT or IFFT depending on whether isign is 1 or -1.
        'vector data] is complex array of length nn, input as data[1...2*nn].
        'Note that the length nn must be an integer power of 2 (this routine
        'does not check for valid length).

        Dim n, mmax, m, i, j, istep As Integer
        Dim wtemp, wr, wpr, wpi, wi, theta As Double
        Dim tempr, tempi As Double

        ' n counts Doubles, two per complex point: nn = 2048 gives n = 4096.
        n = nn << 1
        j = 1
        ' Bit-reversal reordering: j walks the bit-reversed position of i, and the swap happens
        ' only when j > i so each pair is exchanged once. For nn = 4 the trace gives j = 1, 5, 3,
        ' 7 for i = 1, 3, 5, 7, so only points 1 and 2 (binary 01 and 10) trade places.
        For i = 1 To n - 1 Step 2
            If (j > i) Then
                tempr = data(j) : data(j) = data(i) : data(i) = tempr
                tempr = data(j + 1) : data(j + 1) = data(i + 1) : data(i + 1) = tempr
            End If
            ' Adding one in reversed bit order: clear the high bits that are already set (the
            ' While loop), then set the next one.
            m = n >> 1
            While ((m >= 2) And (j > m))
                j -= m
                m >>= 1
            End While
            j += m
        Next i
        'Here begins the Danielson-Lanczos section of the routine 
        mmax = 2
        ' Each pass merges transforms of mmax/2 points into transforms of mmax points, doubling
        ' mmax from 2 up to n, so there are log2(nn) passes (11 for nn = 2048).
        While (n > mmax) 'Outer loop executed log nn times.
            istep = 2 * mmax
            ' The sign of isign sets the rotation direction of the twiddle factor, which is what
            ' separates the forward transform from the inverse one.
            theta = 6.28318530717959 / (isign * mmax)      'Initialize the trigonometric recurrence.
            wtemp = Math.Sin(0.5F * theta)
            ' wpr equals cos(theta) - 1, computed as -2*sin²(theta/2) to keep precision when theta
            ' is small; together with wpi = sin(theta) it lets the loop rotate the twiddle without
            ' calling Sin or Cos again.
            wpr = -2.0F * wtemp * wtemp
            wpi = Math.Sin(theta)
            wr = 1.0F
            wi = 0.0F
            ' m runs over the twiddle positions inside a block (real-part indices 1, 3, 5 ...),
            ' and i visits the same position in every block of size istep.
            For m = 1 To mmax - 1 Step 2 'Here are the two nested inner loops.
                For i = m To n Step istep
                    ' j is the partner point mmax/2 complex points later; tempr + i*tempi is w
                    ' times data(j), which is subtracted into j and added into i (the butterfly).
                    j = i + mmax                                'This is the Danielson-Lanczos formula.
                    tempr = wr * data(j) - wi * data(j + 1)
                    tempi = wr * data(j + 1) + wi * data(j)
                    data(j) = data(i) - tempr
                    data(j + 1) = data(i + 1) - tempi
                    data(i) += tempr
                    data(i + 1) += tempi
                Next i
                ' Rotates w by theta: w becomes w + w*(wpr + i*wpi), the same as multiplying by
                ' e^(i*theta); wtemp keeps the old real part for the imaginary update.
                wtemp = wr                                      'Trigonometric recurrence.
                wr = (wr * wpr) - (wi * wpi) + wr
                wi = wi * wpr + wtemp * wpi + wi
            Next m
            mmax = istep
        End While

        Return data

    End Function ' FFT

    ''' <summary>
    ''' Builds one band of flat-magnitude noise with random phases between CentreFrequency ±
    ''' Bandwidth/2 and inverse-transforms 2*Frequency complex points. The result is fft's
    ''' interleaved real/imaginary array of 4*Frequency + 1 elements, not separated samples.
    ''' </summary>
    Public Function BON(ByVal SamplingRate As Integer, ByVal CentreFrequency As Double, ByVal Bandwidth As Double, ByVal NumberOfOutputSamples As Integer) As Double()

        'Reference: The Art of Digital Audio, 3rd Edition, John Watkinson, Focal Press 1998, ISBN 0 240 51587 1, p697
        Dim Nyquist As Integer, LowCut As Double, HighCut As Double, Frequency As Integer
        Dim LowCutCycles As Integer, HighCutCycles As Integer
        Dim Amplitudes() As Double, Wxy() As Double, VTempx() As Double, VTempy() As Double, X() As Double, Y() As Double
        ' Frequency = 2^(exponent\2), with integer division. For 4096 samples the exponent is 12 and
        ' Frequency is 64; an odd exponent such as 11 (2048 samples) gives 2^5 = 32, so 2*Frequency
        ' stays a power of two as fft requires.
        Dim VINTEXPO As Integer = Int(Log2(NumberOfOutputSamples)) : Frequency = Math.Pow(2, (VINTEXPO \ 2))
        ' Nyquist is an Integer, so an odd SamplingRate is rounded here.
        Nyquist = SamplingRate * 0.5 : LowCut = CentreFrequency - (0.5 * Bandwidth) : HighCut = CentreFrequency + (0.5 * Bandwidth)
        ReDim Amplitudes(0 To Frequency), X(0 To Frequency), Wxy(0 To Frequency), Y(0 To Frequency)
        ' Band edges become bin numbers scaled by (Frequency - 1)/Nyquist and rounded on
        ' assignment to Integer. With SamplingRate 44100, centre 1000 Hz, bandwidth 200 Hz and
        ' Frequency 64: 900*63/22050 = 2.57 gives 3 and 1100*63/22050 = 3.14 gives 3, so a single
        ' bin is filled.
        LowCutCycles = LowCut * (Frequency - 1) / Nyquist
        HighCutCycles = HighCut * (Frequency - 1) / Nyquist

        ' Bins in LowCutCycles..HighCutCycles get unit amplitude and a uniform random phase in
        ' 0..2π; the range must lie inside 0..Frequency or the array index fails, and a band with
        ' LowCutCycles > HighCutCycles leaves all amplitudes zero.
        For LCV = LowCutCycles To HighCutCycles
            Amplitudes(LCV) = 1 : Wxy(LCV) = Rnd() * (2 * Math.PI)
        Next LCV

        ' X and Y hold the mirrored half: bin LCV lands at Frequency - LCV + 2 with its phase
        ' negated, so LCV = 2 goes to index Frequency and LCV = Frequency goes to index 2.
        X(1) = 0 : Y(1) = 0

        For LCV = 2 To Frequency
            X(Frequency - LCV + 2) = Amplitudes(LCV) : Y(Frequency - LCV + 2) = -1 * Wxy(LCV)
        Next LCV ' LCV 

        ' The 2*Frequency polar spectrum is laid out as the positive bins 1..Frequency followed by
        ' the mirrored bins.
        ReDim VTempx(0 To 2 * Frequency), VTempy(0 To 2 * Frequency) : For LCV = 1 To Frequency
            VTempx(LCV) = Amplitudes(LCV) : VTempy(LCV) = Wxy(LCV)
        Next LCV ' LCV
        For LCV = Frequency + 1 To 2 * Frequency
            VTempx(LCV) = X(LCV - Frequency) : VTempy(LCV) = Y(LCV - Frequency)
        Next
        Dim VTempOmega(0 To 4 * Frequency) As Double
        ' Converts amplitude and phase to interleaved real and imaginary parts, the layout fft
        ' expects.
        For LCV = 1 To 2 * Frequency
            VTempOmega(2 * LCV - 1) = VTempx(LCV) * Math.Cos(VTempy(LCV)) : VTempOmega(2 * LCV) = VTempx(LCV) * Math.Sin(VTempy(LCV))
        Next
        BON = fft(VTempOmega, 2 * Frequency, -1)
    End Function
    ''' <summary>
    ''' Natural-log ratio; a zero argument gives negative infinity and a negative one NaN, which
    ''' reach the Int and Ceiling calls in BON and the pink and band generators.
    ''' </summary>
    Public Function Log2(ByVal x As Double) As Double
        Log2 = System.Math.Log(x) / System.Math.Log(2.0#)
    End Function
    ''' <summary>
    ''' Writes data(1) to data(Length - 1) as 8-byte Doubles, skipping index 0; FileMode.Create
    ''' replaces any existing file.
    ''' </summary>
    Function SaveBin(ByVal filename As String, ByVal data() As Double) As Boolean
        Dim I As Integer
        Dim filew As New IO.FileStream(filename, IO.FileMode.Create)
        Dim writer1 As New IO.BinaryWriter(filew)
        For I = 1 To data.Length - 1
            writer1.Write(data(I))
        Next I
        writer1.Close()
        filew.Close()
    End Function

    ''' <summary>
    ''' Builds noise whose spectrum follows TENPSDArray: for 2*TotalNumberOfSplicements windows it
    ''' gives bins 1..1024 a random phase and two independent Gaussian weights, inverse-transforms
    ''' npts points, keeps the windowed real part and adds it into Noise at a hop of
    ''' NumberOfData_Halved/2. The parameters LFrequency, HFrequency and Bandwidth do not change the
    ''' spectrum here.
    ''' </summary>
    Public Function BekNoise_TEN(ByVal SamplingRate As Integer, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean) As Double()

        '1024 was too little. You could actually hear a tone at 400 Hz, or 437.5 Hz, no matter how close
        Dim NumberOfData_Halved As Integer = npts / 2
        Dim LowCutCycles, HighCutCycles As Integer
        Dim NoiseLength As Integer, NoiseMAx As Double
        ' The spectrum file must supply entries up to index 1024, since the loop below reads
        ' TENPSDArray(1) to TENPSDArray(1024).
        Dim TENPSDArray() As Double = OlFun.ReadTENSPLSpectrumFile()
        'Calculate the number of noise splicements required for each portion of Noise
        Dim LengthOfNoise_In_Samples As Integer = SamplingRate * NoiseDuration
        Dim Nyquist As Integer = SamplingRate / 2
        Dim TotalNumberOfSplicements As Integer = Math.Ceiling(LengthOfNoise_In_Samples / NumberOfData_Halved) - 1
        'Redim arrays of the specified length
        Dim Noise(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double : Dim NoiseNorm(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double
        Dim VTempPhases(0 To npts) As Double
        Dim OriginalNoise(0 To npts) As Double : Dim NewNoise(0 To npts) As Double : Dim HanningElongated(0 To npts) As Double
        Dim OmegaX(0 To 2 * npts) As Double, VTempx(0 To 2 * npts) As Double
        Dim BandNoise(0 To npts) As Double
        Dim BandWidthInOctaves As Double = (Log2(HFrequency / LFrequency) / (TotalNumberOfSplicements))

        Dim VTempx2(0 To NumberOfData_Halved) As Double : Dim VTempy(0 To NumberOfData_Halved) As Double
        Me.Show() : NoiseCalculation.Visible = True : NoiseCalculation.Minimum = 1 : NoiseCalculation.Maximum = TotalNumberOfSplicements
        ' With even npts the window is a full raised-cosine curve over 1..npts (see
        ' HanningSecondType), so with windows overlapping by three quarters four of them add up at
        ' each inner sample.
        HanningElongated = HanningSecondType(SamplingRate, npts)
        '*************************
        Dim LCVForNoisePortionsInPercentages = 0
        Dim LCVForPreparation As Integer
        Me.Show() : NoiseCalculation.Visible = True : NoiseCalculation.Minimum = 1 : NoiseCalculation.Maximum = TotalNumberOfSplicements
        HanningElongated = HanningSecondType(SamplingRate, npts)
        '*************************

        LCVForNoisePortionsInPercentages = 0


        ' Runs 86 windows in the 1-second example; the last starts at 512*85 = 43520 and ends at
        ' 45568, so indices 45569..46080 of Noise remain zero.
        For LCV4 = 1 To TotalNumberOfSplicements * 2


            LCVForNoisePortionsInPercentages = LCVForNoisePortionsInPercentages + 1
            '****************
            LowCutCycles = 1 : HighCutCycles = 1024
            'Obtain random phases, and shift the to the right. The imaginary part of the FFT of purely real function is an odd value
            For LCVForPreparation = LowCutCycles To HighCutCycles
                ' Bin k lives at index k + 1 and its mirror npts - k at index npts - k + 1, with
                ' the negated phase: k = 1 pairs indices 2 and 2048, while k = 1024 maps both to
                ' index 1025, which is zeroed after the loop.
                VTempPhases(LCVForPreparation + 1) = (Rnd() * (2 * Math.PI))
                VTempPhases(npts - LCVForPreparation + 1) = -1 * VTempPhases(LCVForPreparation + 1)
            Next LCVForPreparation

            For LCVForPreparation = 1 To NumberOfData_Halved
                ' New Gaussian draws for every window, one scaling the cosine (real) part and one
                ' the sine (imaginary) part of each bin.
                VTempx2(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) : VTempy(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) 'Generate Gaussian random numbers
            Next LCVForPreparation

            For LCVForPreparation = LowCutCycles To HighCutCycles
                ' The mirror bin reuses the same PSD value and Gaussian weights, and the negated
                ' phase flips only the sine term, so it holds the complex conjugate; that symmetry
                ' is what makes the inverse transform real.
                OriginalNoise(LCVForPreparation + 1) = Math.Sin(VTempPhases(LCVForPreparation + 1)) * TENPSDArray(LCVForPreparation) * VTempy(LCVForPreparation)
                OriginalNoise(npts - LCVForPreparation + 1) = Math.Sin(VTempPhases(npts - LCVForPreparation + 1)) * TENPSDArray(LCVForPreparation) * VTempy(LCVForPreparation)
                NewNoise(LCVForPreparation + 1) = Math.Cos(VTempPhases(LCVForPreparation + 1)) * TENPSDArray(LCVForPreparation) * VTempx2(LCVForPreparation)
                NewNoise(npts - LCVForPreparation + 1) = Math.Cos(VTempPhases(npts - LCVForPreparation + 1)) * TENPSDArray(LCVForPreparation) * VTempx2(LCVForPreparation)

            Next LCVForPreparation

            'Band pass filtering

            OriginalNoise(1024 + 1) = 0 : NewNoise(1024 + 1) = 0 : OriginalNoise(1) = 0 : NewNoise(1) = 0


            ' NewNoise supplies the real parts (odd indices) and OriginalNoise the imaginary parts
            ' (even indices).
            For LCV = 1 To npts
                OmegaX(2 * LCV - 1) = NewNoise(LCV) : OmegaX(2 * LCV) = OriginalNoise(LCV)
            Next

            ' fft overwrites OmegaX, so VTempx and OmegaX are the same array afterwards; the next
            ' window rewrites all of indices 1..2*npts before transforming again.
            VTempx = fft(OmegaX, (npts), -1) 'real component

            'Add Nth portion of noise to the M-long noise value
            For LCV = 1 To npts
                ' Only the real parts are kept, since the conjugate-symmetric spectrum leaves the
                ' imaginary parts near zero; each sample is multiplied by the window.
                BandNoise(LCV) = 1 * VTempx(2 * LCV - 1) * HanningElongated(LCV)
            Next LCV

            NoiseMAx = FindMax(BandNoise)

            ' Overlap-add at offset 512*(k - 1) for the k-th window: k = 3 writes indices
            ' 1025..3072.
            For LCV = 1 To npts
                Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) = Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) + BandNoise(LCV)
            Next LCV


            'This creates  {NumberOfData_Halved} spaces of  {NumberOfData_Halved} values in each space :
            NoiseLength = NumberOfData_Halved * (LCVForNoisePortionsInPercentages - 1) + npts

            'Increment the noise progress bar

            NoiseCalculation.PerformStep() : System.Windows.Forms.Application.DoEvents() 'Do events
        Next LCV4
        '**************************
        NoiseCalculation.Visible = False    'Make progress bar invisible
        '**************************
        'Scale the noise to its maximum value

        NoiseMAx = FindMax(Noise) : NoiseLength = Noise.Length - 1
        ' True keeps the time order; False reverses it so Noise(NoiseLength) comes first, which
        ' puts the zero tail of the buffer at the start. NoiseNorm(0) stays 0, and a buffer that
        ' is all zero gives NaN from 0/0.
        If CentreFDirection = True Then
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(LCV) / NoiseMAx
            Next LCV
        Else
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(NoiseLength - LCV + 1) / NoiseMAx
            Next LCV
        End If
        NoiseReady = True

        Return NoiseNorm

    End Function

    ''' <summary>
    ''' Same window and overlap-add scheme as BekNoise_TEN, but every window fills one fixed band
    ''' centred on the mean of LFrequency and HFrequency, Bandwidth wide, with flat level and
    ''' Gaussian weights; no sweep takes place.
    ''' </summary>
    Public Function BekNoise_LowPass(ByVal SamplingRate As Integer, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean) As Double()

        'Based on VAE_science 31 08 2004 Bekesy_speed_test

        'NEW BEKESY NOISE GENERATION 
        '1024 was too little. You could actually hear a tone at 400 Hz, or 437.5 Hz, no matter how close
        '2048 could be too narrow. If so 4096

        Dim NumberOfData_Halved As Integer = npts / 2
        Dim LowCutCycles As Integer, temp As Double, HighCutCycles As Integer
        Dim NoiseLength As Integer, NoiseMAx As Double


        'Calculate the number of noise splicements required for each portion of Noise
        Dim LengthOfNoise_In_Samples As Integer = SamplingRate * NoiseDuration
        Dim Nyquist As Integer = SamplingRate / 2
        ' Same sizing as BekNoise_TEN: 43 splicements and a 0..46080 buffer for one second at
        ' 44100 Hz.
        Dim TotalNumberOfSplicements As Integer = Math.Ceiling(LengthOfNoise_In_Samples / NumberOfData_Halved) - 1
        'Redim arrays of the specified length
        Dim Noise(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double : Dim NoiseNorm(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double
        Dim VTempPhases(0 To npts) As Double
        Dim OriginalNoise(0 To npts) As Double : Dim NewNoise(0 To npts) As Double : Dim HanningElongated(0 To npts) As Double
        Dim OmegaX(0 To 2 * npts) As Double, VTempx(0 To 2 * npts) As Double
        Dim BandNoise(0 To npts) As Double
        Dim BandWidthInOctaves As Double = (Log2(HFrequency / LFrequency) / (TotalNumberOfSplicements))

        Dim VTempx2(0 To NumberOfData_Halved) As Double : Dim VTempy(0 To NumberOfData_Halved) As Double
        Me.Show() : NoiseCalculation.Visible = True : NoiseCalculation.Minimum = 1 : NoiseCalculation.Maximum = TotalNumberOfSplicements
        HanningElongated = HanningSecondType(SamplingRate, npts)
        '*************************

        Dim LCVForNoisePortionsInPercentages = 0
        Dim LCVForPreparation As Integer


        For LCV4 = 1 To TotalNumberOfSplicements * 2

            LCVForNoisePortionsInPercentages = LCVForNoisePortionsInPercentages + 1
            '****************
            temp = 0.5 * (HFrequency + LFrequency)

            '-------------------------------------------------------
            'When the mean frequency (temp) is presented, you have the centre of the noise around the frequency
            LowCutCycles = (temp - (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist
            ' The band must stay within 0..NumberOfData_Halved Hz bins, since bin LCV also indexes
            ' VTempx2 and VTempy (0..1024) and LCV + 1 must not be negative.
            HighCutCycles = (temp + (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist


            ' Clears the spectrum so only the bins set below are non-zero in this window.
            For LCV = 1 To npts
                NewNoise(LCV) = 0 : OriginalNoise(LCV) = 0
            Next LCV

            ' Phases are drawn only for in-band bins and only those are read below, so stale
            ' values elsewhere in VTempPhases are harmless.
            For LCV = LowCutCycles To HighCutCycles
                VTempPhases(LCV + 1) = (Rnd() * (2 * Math.PI))
                VTempPhases(npts - LCV + 1) = -1 * VTempPhases(LCV + 1)
            Next LCV

            For LCVForPreparation = 1 To NumberOfData_Halved
                VTempx2(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) : VTempy(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) 'Generate Gaussian random numbers
            Next LCVForPreparation

            For LCVForPreparation = LowCutCycles To HighCutCycles
                ' Like the TEN version but without a PSD factor: the band is flat apart from the
                ' Gaussian weights, and the mirrored bins hold the conjugates.
                OriginalNoise(LCVForPreparation + 1) = Math.Sin(VTempPhases(LCVForPreparation + 1)) * VTempy(LCVForPreparation)
                OriginalNoise(npts - LCVForPreparation + 1) = Math.Sin(VTempPhases(npts - LCVForPreparation + 1)) * VTempy(LCVForPreparation)
                NewNoise(LCVForPreparation + 1) = Math.Cos(VTempPhases(LCVForPreparation + 1)) * VTempx2(LCVForPreparation)
                NewNoise(npts - LCVForPreparation + 1) = Math.Cos(VTempPhases(npts - LCVForPreparation + 1)) * VTempx2(LCVForPreparation)
            Next LCVForPreparation

            For LCV = 1 To npts
                OmegaX(2 * LCV - 1) = NewNoise(LCV) : OmegaX(2 * LCV) = OriginalNoise(LCV)
            Next

            VTempx = fft(OmegaX, (npts), -1) 'real component


            'Add Nth portion of noise to the M-long noise value
            For LCV = 1 To npts
                ' Windowed real part of the inverse transform, added below at the same hop of 512
                ' as in BekNoise_TEN.
                BandNoise(LCV) = 1 * VTempx(2 * LCV - 1) * HanningElongated(LCV)
            Next LCV

            NoiseMAx = FindMax(BandNoise)

            For LCV = 1 To npts
                Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) = Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) + BandNoise(LCV)
            Next LCV


            'This creates  {NumberOfData_Halved} spaces of  {NumberOfData_Halved} values in each space :
            NoiseLength = NumberOfData_Halved * (LCVForNoisePortionsInPercentages - 1) + npts

            'Increment the noise progress bar

            NoiseCalculation.PerformStep() : System.Windows.Forms.Application.DoEvents() 'Do events
        Next LCV4
        '**************************
        NoiseCalculation.Visible = False    'Make progress bar invisible
        '**************************
        'Scale the noise to its maximum value

        NoiseMAx = FindMax(Noise) : NoiseLength = Noise.Length - 1
        If CentreFDirection = True Then
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(LCV) / NoiseMAx
            Next LCV
        Else
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(NoiseLength - LCV + 1) / NoiseMAx
            Next LCV
        End If
        NoiseReady = True

        Return NoiseNorm

    End Function


    ''' <summary>
    ''' Makes the swept noise: when HFrequency exceeds LFrequency by more than 0.1 the band centre
    ''' climbs from LFrequency to HFrequency in equal steps of log2 frequency, one window per step,
    ''' each window normalized to a peak of one half before being overlap-added. Otherwise a fixed
    ''' band at the mean frequency is built, and only when PreviewMode is set. The result is scaled
    ''' to peak 1 and reversed for CentreFDirection False.
    ''' </summary>
    Public Function BekNoise(ByVal SamplingRate As Integer, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean) As Double()

        'Based on VAE_science 31 08 2004 Bekesy_speed_test

        'NEW BEKESY NOISE GENERATION 
        '1024 was too little. You could actually hear a tone at 400 Hz, or 437.5 Hz, no matter how close
        '2048 could be too narrow. If so 4096

        Dim NumberOfData_Halved As Integer = npts / 2
        Dim LowCutCycles As Integer, temp As Double, HighCutCycles As Integer
        Dim NoiseLength As Integer, NoiseMAx As Double


        Dim TENPSDArray() As Double = OlFun.ReadTENSPLSpectrumFile()

        'Calculate the number of noise splicements required for each portion of Noise
        Dim LengthOfNoise_In_Samples As Integer = SamplingRate * NoiseDuration
        Dim Nyquist As Integer = SamplingRate / 2
        Dim TotalNumberOfSplicements As Integer = Math.Ceiling(LengthOfNoise_In_Samples / NumberOfData_Halved) - 1
        'Redim arrays of the specified length
        Dim Noise(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double : Dim NoiseNorm(TotalNumberOfSplicements * NumberOfData_Halved + npts) As Double
        Dim VTempPhases(0 To npts) As Double
        Dim OriginalNoise(0 To npts) As Double : Dim NewNoise(0 To npts) As Double : Dim HanningElongated(0 To npts) As Double
        Dim OmegaX(0 To 2 * npts) As Double, VTempx(0 To 2 * npts) As Double
        Dim BandNoise(0 To npts) As Double
        ' Octaves per splicement: for 250 to 4000 Hz over 43 splicements, log2(16)/43 ≈ 0.093.
        Dim BandWidthInOctaves As Double = (Log2(HFrequency / LFrequency) / (TotalNumberOfSplicements))
        Dim VTempx2(0 To NumberOfData_Halved) As Double : Dim VTempy(0 To NumberOfData_Halved) As Double
        Me.Show() : NoiseCalculation.Visible = True : NoiseCalculation.Minimum = 1 : NoiseCalculation.Maximum = TotalNumberOfSplicements
        HanningElongated = HanningSecondType(SamplingRate, npts)
        '*************************
        Dim LCVForNoisePortionsInPercentages = 0
        Dim LCVForPreparation As Integer


        ' The 0.1 Hz threshold separates a sweep from the fixed-centre case; equal frequencies and
        ' the 0.01 Hz difference that halas uses for low-pass and TEN requests both go to the Else
        ' branch.
        If (HFrequency - LFrequency) > 0.1 Then
            ' The step is half a splicement in octaves, giving 2*TotalNumberOfSplicements + 1
            ' centres when no float rounding drops the last one. With 250 to 4000 Hz, 1 s at 44100
            ' Hz: 87 windows, the last starting at 512*86 = 44032 and ending at 46080, exactly the
            ' top of Noise.
            For LCV4B = Log2(LFrequency) To Log2(HFrequency) Step BandWidthInOctaves / 2 'Creates 2(Total number of splicement steps) noise splicements. At each splicement those noise are both added together
                LCVForNoisePortionsInPercentages = LCVForNoisePortionsInPercentages + 1
                '****************
                temp = Math.Pow(2, LCV4B)

                ' Worked value: at a centre of 1000 Hz the bandwidth is 24.7*(4.37 + 1) ≈ 132.6
                ' Hz; the parameter Bandwidth is overwritten and recomputed on every step.
                If PRISAREN_MAIN.ERBAsBandwidth = True Then Bandwidth = 24.7 * (4.37 * (temp) / 1000 + 1) 'ERB rate - the bandwidth of noise - Illusion of sound.pdf, pg 56

                '-------------------------------------------------------
                'When the mean frequency (temp) is presented, you have the centre of the noise around the frequency and a band of 1 ERB
                LowCutCycles = (temp - (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist
                HighCutCycles = (temp + (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist

                ' The band moves every step, so bins set by the previous window must be cleared
                ' here.
                For LCV = 1 To npts
                    NewNoise(LCV) = 0 : OriginalNoise(LCV) = 0
                Next LCV

                For LCV = LowCutCycles To HighCutCycles
                    VTempPhases(LCV + 1) = (Rnd() * (2 * Math.PI))
                    VTempPhases(npts - LCV + 1) = -1 * VTempPhases(LCV + 1)
                Next LCV

                For LCVForPreparation = LowCutCycles To HighCutCycles
                    ' Unit magnitude with only the phase random in the sweep, unlike the Gaussian
                    ' weights of the other generators.
                    OriginalNoise(LCVForPreparation + 1) = Math.Sin(VTempPhases(LCVForPreparation + 1))
                    OriginalNoise(npts - LCVForPreparation + 1) = Math.Sin(VTempPhases(npts - LCVForPreparation + 1))
                    NewNoise(LCVForPreparation + 1) = Math.Cos(VTempPhases(LCVForPreparation + 1))
                    NewNoise(npts - LCVForPreparation + 1) = Math.Cos(VTempPhases(npts - LCVForPreparation + 1))
                Next LCVForPreparation

                For LCV = 1 To npts
                    OmegaX(2 * LCV - 1) = NewNoise(LCV) : OmegaX(2 * LCV) = OriginalNoise(LCV)
                Next

                VTempx = fft(OmegaX, (npts), -1) 'real component


                'Add Nth portion of noise to the M-long noise value
                For LCV = 1 To npts
                    BandNoise(LCV) = VTempx(2 * LCV - 1) * HanningElongated(LCV)
                Next LCV

                'Normalize noise to max value
                NoiseMAx = FindMax(BandNoise)

                For LCV = 1 To npts
                    ' Each window is scaled to a peak of 0.5 before adding, so windows of
                    ' different widths add in at equal peak; a window with no in-band bins has a
                    ' zero peak and gives NaN here.
                    Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) = Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) + BandNoise(LCV) / (2 * NoiseMAx)
                Next LCV


                'This creates  {NumberOfData_Halved} spaces of  {NumberOfData_Halved} values in each space :
                NoiseLength = NumberOfData_Halved * (LCVForNoisePortionsInPercentages - 1) + npts

                'Increment the noise progress bar
                NoiseCalculation.PerformStep()
            Next LCV4B
        Else 'Noise as pure tone
            ' Fixed-centre branch, the same scheme as BekNoise_LowPass.
            For LCV4 = 1 To TotalNumberOfSplicements * 2
                LCVForNoisePortionsInPercentages = LCVForNoisePortionsInPercentages + 1
                '****************
                temp = 0.5 * (HFrequency + LFrequency)
                If PRISAREN_MAIN.ERBAsBandwidth = True Then Bandwidth = 24.7 * (4.37 * (temp) / 1000 + 1)
                LowCutCycles = (temp - (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist
                HighCutCycles = (temp + (0.5 * Bandwidth)) * NumberOfData_Halved / Nyquist
                For LCV = 1 To npts
                    NewNoise(LCV) = 0 : OriginalNoise(LCV) = 0
                Next LCV
                ' When PreviewMode is False nothing is built, BandNoise keeps the zeros it was
                ' created with, and zeros are added below.
                If PRISAREN_MAIN.PreviewMode Then
                    For LCV = LowCutCycles To HighCutCycles
                        VTempPhases(LCV + 1) = (Rnd() * (2 * Math.PI))
                        VTempPhases(npts - LCV + 1) = -1 * VTempPhases(LCV + 1)
                    Next LCV
                    For LCVForPreparation = 1 To NumberOfData_Halved
                        VTempx2(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) : VTempy(LCVForPreparation) = OlFun.Normal_Gauss(1, 0) 'Generate Gaussian random numbers
                    Next LCVForPreparation
                    For LCVForPreparation = LowCutCycles To HighCutCycles
                        OriginalNoise(LCVForPreparation + 1) = Math.Sin(VTempPhases(LCVForPreparation + 1)) * VTempy(LCVForPreparation)
                        OriginalNoise(npts - LCVForPreparation + 1) = Math.Sin(VTempPhases(npts - LCVForPreparation + 1)) * VTempy(LCVForPreparation)
                        NewNoise(LCVForPreparation + 1) = Math.Cos(VTempPhases(LCVForPreparation + 1)) * VTempx2(LCVForPreparation)
                        NewNoise(npts - LCVForPreparation + 1) = Math.Cos(VTempPhases(npts - LCVForPreparation + 1)) * VTempx2(LCVForPreparation)
                    Next LCVForPreparation

                    For LCV = 1 To npts
                        OmegaX(2 * LCV - 1) = NewNoise(LCV) : OmegaX(2 * LCV) = OriginalNoise(LCV)
                    Next
                    VTempx = fft(OmegaX, (npts), -1) 'real component


                    'Add Nth portion of noise to the M-long noise value
                    For LCV = 1 To npts
                        BandNoise(LCV) = VTempx(2 * LCV - 1) * HanningElongated(LCV)
                    Next LCV

                    NoiseMAx = FindMax(BandNoise)
                End If

                For LCV = 1 To npts
                    Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) = Noise(NumberOfData_Halved / 2 * (LCVForNoisePortionsInPercentages - 1) + LCV) + BandNoise(LCV)
                Next LCV


                'This creates  {NumberOfData_Halved} spaces of  {NumberOfData_Halved} values in each space :
                NoiseLength = NumberOfData_Halved * (LCVForNoisePortionsInPercentages - 1) + npts

                'Increment the noise progress bar

                NoiseCalculation.PerformStep() : System.Windows.Forms.Application.DoEvents() 'Do events
            Next LCV4
        End If
        NoiseCalculation.Visible = False    'Make progress bar invisible
        '**************************
        'Scale the noise to its maximum value
        NoiseMAx = FindMax(Noise) : NoiseLength = Noise.Length - 1
        If CentreFDirection = True Then
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(LCV) / NoiseMAx
            Next LCV
        Else
            For LCV = 1 To NoiseLength
                NoiseNorm(LCV) = Noise(NoiseLength - LCV + 1) / NoiseMAx
            Next LCV
        End If
        NoiseReady = True
        Return NoiseNorm

    End Function

    ''' <summary>
    ''' Returns NN + 1 values with index 0 left at 0; SamplingRate is not used. For even NN the
    ''' middle loop runs from NN/2 + 1 to NN/2 and so runs zero times, and both outer loops evaluate
    ''' 0.5*(1 - cos(2π*LCV/(NN - 1))), giving one raised-cosine curve over 1..NN. For NN = 2048
    ''' that is about 2.4e-6 at indices 1 and 2048 and close to 1 near 1024.
    ''' </summary>
    Public Function HanningSecondType(ByVal SamplingRate As Double, ByVal NN As Integer) As Double()

        Dim Hanning(0 To NN) As Double
        Dim LCV As Integer

        'First & Third Reserved interval
        For LCV = 1 To NN / 2
            Hanning(LCV) = 0.5 * (1 - (Math.Cos((2 * Math.PI * LCV) / (NN - 1))))
        Next

        'Second interval at other values - equal to 1
        For LCV = NN / 2 + 1 To NN - NN / 2
            Hanning(LCV) = 1
        Next

        For LCV = NN - NN / 2 + 1 To NN
            Hanning(LCV) = 0.5 * (1 - (Math.Cos((2 * Math.PI * (LCV - NN + NN)) / (NN - 1))))
        Next

        Return Hanning

    End Function

    ''' <summary>
    ''' Largest absolute value over indices 1..Length-1, with index 0 ignored to match the 1-based
    ''' arrays used here; the array needs at least two elements, since Values(1) is read first.
    ''' Example: {0, -3, 2} gives 3.
    ''' </summary>
    Function FindMax(ByVal Values() As Double) As Double

        Dim maxx As Double, LCV As Long

        maxx = Math.Abs(Values(1))

        For LCV = 1 To Values.Length - 1

            If Math.Abs(Values(LCV)) > maxx Then maxx = Math.Abs(Values(LCV))

        Next LCV

        FindMax = maxx

    End Function


    ''' <summary>
    ''' Writes a twelve-line text description of a swept noise into Destination, with a file name
    ''' built like the WAV name from the parameters, the SamplingRate field, PRISAREN_MAIN.Ear and
    ''' the sound-card resolution. Convert.ToString and Date.Now use the current culture, so the
    ''' decimal separator in the name and the date format depend on system settings.
    ''' </summary>
    Public Function CreateNoiseInfoFile(ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean, ByVal Destination As String) As Boolean

        ' The .inf name uses FOR or REV, as the matching .wav name does, so the loader finds it
        ' beside the .wav.
        Dim FDirectionName As String, FDirectionName1 As String
        If CentreFDirection = True Then
            FDirectionName = "FOR" : FDirectionName1 = "Upward"
        Else
            FDirectionName = "REV" : FDirectionName1 = "Downward"
        End If
        Dim NoiseName As String
        If PRISAREN_MAIN.ERBAsBandwidth = True Then
            NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=ONE_ERB_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.inf"
        Else
            NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=" & Convert.ToString(Bandwidth) & "_Hz_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.inf"
        End If

        ' A relative Destination is resolved against the application root, so the current
        ' directory is set there before the existence check; afterwards it is moved into
        ' Destination so WriteAllLines can use the bare file name.
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If System.IO.Directory.Exists(Destination) = False Then
            System.IO.Directory.CreateDirectory(Destination)
        End If
        System.IO.Directory.SetCurrentDirectory(Destination)
        Dim DescriptionOfNoise(0 To 11) As String
        DescriptionOfNoise(0) = "Basic parameters of the noise:"
        DescriptionOfNoise(1) = "The lowest centre frequency of the noise = " & Convert.ToString(LFrequency) & " Hz"
        DescriptionOfNoise(2) = "The highest centre frequency of the noise = " & Convert.ToString(HFrequency) & " Hz"
        If PRISAREN_MAIN.ERBAsBandwidth = True Then
            DescriptionOfNoise(3) = "The bandwidth of the noise = ONE ERB"
        Else
            DescriptionOfNoise(3) = "The bandwidth of the noise = " & Convert.ToString(Bandwidth) & " Hz"
        End If
        DescriptionOfNoise(4) = "Sampling rate = " & Convert.ToString(SamplingRate) & " Hz"
        DescriptionOfNoise(5) = "Noise duration = " & Convert.ToString(NoiseDuration) & " s"
        DescriptionOfNoise(6) = "Centre Frequency sweep direction : " & FDirectionName1
        DescriptionOfNoise(7) = "Channel = " & PRISAREN_MAIN.Ear
        DescriptionOfNoise(8) = "Bits per sample = " & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution)
        DescriptionOfNoise(9) = "Created on : " & Date.Now & " by (computer\user) : " & My.User.Name.TrimEnd()
        DescriptionOfNoise(10) = Application.ProductName & "   ver. " & Application.ProductVersion
        DescriptionOfNoise(11) = My.Computer.Info.OSFullName & "  " & My.Computer.Info.OSPlatform
        ' WriteAllLines replaces any existing file of the same name.
        System.IO.File.WriteAllLines(NoiseName, DescriptionOfNoise)
        ' Puts the current directory back, which later relative paths in the save functions rely
        ' on.
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        Return True

    End Function

    ''' <summary>
    ''' Both the file name and the frequency lines are taken from the low-pass values held by
    ''' PRISAREN_MAIN; of the parameters only NoiseDuration and Destination are used, and the
    ''' sampling rate line reads the SamplingRate field.
    ''' </summary>
    Public Function CreateLowPassNoiseInfoFile(ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean, ByVal Destination As String) As Boolean

        Dim NoiseName As String = "LowPassNoise_from_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.LowesFrqLowPassNoise) & "_Hz_to_CutOff=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.LBNCutOffFrequency) & "_Hz_SR=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.inf"
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If System.IO.Directory.Exists(Destination) = False Then
            System.IO.Directory.CreateDirectory(Destination)
        End If
        System.IO.Directory.SetCurrentDirectory(Destination)
        Dim DescriptionOfNoise(0 To 10) As String
        DescriptionOfNoise(0) = "Basic parameters of the LOWPASS noise:"
        DescriptionOfNoise(1) = "The lowest frequency of the noise = " & Convert.ToString(PRISAREN.PRISAREN_MAIN.LowesFrqLowPassNoise) & " Hz"
        DescriptionOfNoise(2) = "The CutOff frequency of the noise = " & Convert.ToString(PRISAREN.PRISAREN_MAIN.LBNCutOffFrequency) & " Hz"
        DescriptionOfNoise(3) = "Sampling rate = " & Convert.ToString(SamplingRate) & " Hz"
        DescriptionOfNoise(4) = "Noise duration = " & Convert.ToString(NoiseDuration) & " s"
        DescriptionOfNoise(5) = "Channel = " & PRISAREN_MAIN.Ear
        DescriptionOfNoise(6) = "Bits per sample = " & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution)
        DescriptionOfNoise(7) = "Created on : " & Date.Now & " by (computer\user) : " & My.User.Name.TrimEnd()
        DescriptionOfNoise(8) = Application.ProductName & "   ver. " & Application.ProductVersion
        DescriptionOfNoise(9) = My.Computer.Info.OSFullName & "  " & My.Computer.Info.OSPlatform
        System.IO.File.WriteAllLines(NoiseName, DescriptionOfNoise)
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        Return True

    End Function

    ''' <summary>
    ''' The name depends only on duration, ear and resolution, so a new TEN noise of the same kind
    ''' replaces the previous description; the frequency lines are fixed text.
    ''' </summary>
    Public Function CreateTENSPLNoiseInfoFile(ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean, ByVal Destination As String) As Boolean

        Dim NoiseName As String = "TENSPLNoise_Dur=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.inf"
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If System.IO.Directory.Exists(Destination) = False Then
            System.IO.Directory.CreateDirectory(Destination)
        End If
        System.IO.Directory.SetCurrentDirectory(Destination)
        Dim DescriptionOfNoise(0 To 15) As String
        DescriptionOfNoise(0) = "Basic parameters of the TEN SPL  noise:"
        DescriptionOfNoise(1) = "The lowest frequency of the noise = 10 Hz  Hz"
        DescriptionOfNoise(2) = "The highest frequency of the noise = 11020  Hz"
        DescriptionOfNoise(3) = "Sampling rate = " & Convert.ToString(SamplingRate) & " Hz"
        DescriptionOfNoise(4) = "Noise duration = " & Convert.ToString(NoiseDuration) & " s"
        DescriptionOfNoise(5) = "Channel = " & PRISAREN_MAIN.Ear
        DescriptionOfNoise(6) = "Bits per sample = " & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution)
        DescriptionOfNoise(7) = "Created by means of iFFt on : " & Date.Now & " by (computer\user) : " & My.User.Name.TrimEnd()
        DescriptionOfNoise(8) = "The Power Spectrum Density (PSD) function calculated by means of the matlab function"
        DescriptionOfNoise(9) = "psd(TENSPLNoise, 2048 ,SamplingRate) can be seen in TEN_PSD.jpg in the TENSPLNoise Directory"
        DescriptionOfNoise(10) = Application.ProductName & "   ver. " & Application.ProductVersion
        DescriptionOfNoise(11) = My.Computer.Info.OSFullName & "  " & My.Computer.Info.OSPlatform
        System.IO.File.WriteAllLines(NoiseName, DescriptionOfNoise)
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        Return True

    End Function

    ''' <summary>
    ''' Writes the swept noise as a WAV into Destination, using the same name pattern as
    ''' CreateNoiseInfoFile apart from the extension. Only a sweep (HFrequency - LFrequency &gt;
    ''' 0.1, the same test BekNoise uses) is saved, and only at 16 or 24 bits; any other resolution
    ''' writes nothing.
    ''' </summary>
    Public Function SaveNoiseFile_BekedyNoise(ByVal Noise() As Double, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean, ByVal Destination As String) As Boolean

        Dim FDirectionName As String : Dim NoiseName As String

        If CentreFDirection = True Then FDirectionName = "FOR" Else FDirectionName = "REV"
        If PRISAREN_MAIN.ERBAsBandwidth = True Then
            NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=ONE_ERB_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        Else
            NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=" & Convert.ToString(Bandwidth) & "_Hz_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        End If
        System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If (HFrequency - LFrequency) > 0.1 Then
            If Not System.IO.Directory.Exists("Noise") Then : System.IO.Directory.CreateDirectory(Destination) : End If
            System.IO.Directory.SetCurrentDirectory(Destination)
            ' The same array is passed as both signals; SaveSignalToWaveFile uses the second one
            ' only for the calibration tone file.
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 16 Then SaveSignalToWaveFile(Noise, Noise, NoiseName, SamplingRate)
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 24 Then : Dim Saver As New OlFun : Saver.SaveSignalTo24BIT_WaveFile(Noise, Noise, NoiseName, SamplingRate) : End If
        End If
        ' Resets to PRISAREN_MAIN's current root directory, not the copy taken when the form was
        ' created.
        System.IO.Directory.SetCurrentDirectory(PRISAREN.PRISAREN_MAIN.ApplicationRootDirectory)
        Return True

    End Function

    ''' <summary>
    ''' Writes up to three WAV files from one Noise array: a low-pass file when LowPassNoisePresent
    ''' is set, a TEN file when TENSPLNoisePresent is set, and a SwNoise file for equal frequencies
    ''' or a Destination of Noise. The low-pass and TEN names come from PRISAREN_MAIN values rather
    ''' than the parameters.
    ''' </summary>
    Public Function SaveNoiseFile(ByVal Noise() As Double, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal NoiseDuration As Double, ByVal Bandwidth As Double, ByVal CentreFDirection As Boolean, ByVal Destination As String) As Boolean

        If PRISAREN.PRISAREN_MAIN.LowPassNoisePresent = True Then
            Dim LowPassNoiseName As String = "LowPassNoise_from_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.LowesFrqLowPassNoise) & "_Hz_to_CutOff=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.LBNCutOffFrequency) & "_Hz_SR=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
            If System.IO.Directory.Exists(Destination) = False Then : System.IO.Directory.CreateDirectory(Destination) : End If
            System.IO.Directory.SetCurrentDirectory(Destination)
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 16 Then SaveSignalToWaveFile(Noise, Noise, LowPassNoiseName, SamplingRate)
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 24 Then : Dim Saver As New OlFun : Saver.SaveSignalTo24BIT_WaveFile(Noise, Noise, LowPassNoiseName, SamplingRate) : End If
        End If
        If PRISAREN.PRISAREN_MAIN.TENSPLNoisePresent = True Then
            Dim TENPSLName As String = "TENSPLNoise_Dur=" & Convert.ToString(PRISAREN.PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
            If System.IO.Directory.Exists(Destination) = False Then : System.IO.Directory.CreateDirectory(Destination) : End If
            System.IO.Directory.SetCurrentDirectory(Destination)
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 16 Then SaveSignalToWaveFile(Noise, Noise, TENPSLName, SamplingRate)
            If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 24 Then : Dim Saver As New OlFun : Saver.SaveSignalTo24BIT_WaveFile(Noise, Noise, TENPSLName, SamplingRate) : End If
        End If
        ' A difference that rounds to 0.01 is how halas marks a low-pass or TEN request, so no
        ' SwNoise file is written for it: 1000.01 - 1000 ≈ 0.00999999999999 rounds to 0.01.
        If Math.Round(HFrequency - LFrequency, 2) = 0.01 Then
        Else
            Dim FDirectionName As String : Dim NoiseName As String
            If CentreFDirection = True Then FDirectionName = "FOR" Else FDirectionName = "REV"
            If PRISAREN_MAIN.ERBAsBandwidth = True Then
                NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=ONE_ERB_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            Else
                NoiseName = "SwNoise_" & Convert.ToString(LFrequency) & "_Hz_" & Convert.ToString(HFrequency) & "_Hz_Band=" & Convert.ToString(Bandwidth) & "_Hz_SR=" & Convert.ToString(SamplingRate) & "_Hz_Dur=" & Convert.ToString(NoiseDuration) & "s_" & FDirectionName & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN.PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            End If
            System.IO.Directory.SetCurrentDirectory(ApplicationRootDirectory)
            ' Equal frequencies are written into PrevNoise, and a sweep into Destination when that
            ' is Noise (halas). The low-pass and TEN makers pass their own folders and write no
            ' swept-noise file.
            If (HFrequency = LFrequency) Or Destination = "Noise" Then
                ' Destination is a ByVal String, so replacing it with PrevNoise changes only this
                ' call's copy.
                If (HFrequency = LFrequency) Then Destination = "PrevNoise"
                If Not System.IO.Directory.Exists(Destination) Then : System.IO.Directory.CreateDirectory(Destination) : End If
                System.IO.Directory.SetCurrentDirectory(Destination)
                If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 16 Then SaveSignalToWaveFile(Noise, Noise, NoiseName, SamplingRate)
                If PRISAREN.PRISAREN_MAIN.SoundCardResolution = 24 Then : Dim Saver As New OlFun : Saver.SaveSignalTo24BIT_WaveFile(Noise, Noise, NoiseName, SamplingRate) : End If
            End If
        End If
        System.IO.Directory.SetCurrentDirectory(PRISAREN.PRISAREN_MAIN.ApplicationRootDirectory)
        Return True

    End Function
    ''' <summary>
    ''' Writes a 44-byte RIFF/WAVE header and then 16-bit stereo frames from SSSS(0) to SSSS(Length
    ''' - 2), Length - 1 frames in all. Char writes here are ASCII, so each takes one byte and the
    ''' header stays 44 bytes. Example: 44101 values give a data size of 176400 and a RIFF size of
    ''' 176436.
    ''' </summary>
    Public Function SaveSignalToWaveFile(ByVal SSSS() As Double, ByVal TTTT() As Double, ByVal filename As String, ByVal SamplingRate As Integer) As Boolean
        Dim filew As New IO.FileStream(filename, IO.FileMode.Create)
        Dim writer1 As New IO.BinaryWriter(filew)
        With writer1
            .Write("R"c) : .Write("I"c) : .Write("F"c) : .Write("F"c) '4
            ' RIFF size is the data bytes plus 36: four bytes per frame (two channels of two
            ' bytes).
            .Write(((SSSS.Length - 1) * 4) + 44 - 8) '4 - size of the whole file minus the first 8 bytes
            .Write("W"c) : .Write("A"c) : .Write("V"c) : .Write("E"c) '4
            .Write("f"c) : .Write("m"c) : .Write("t"c) : .Write(" "c) '4 fmt and horizontal trace
            .Write(16) '4 - size of the foll. part
            .Write(131073) 'PCM format, 2 channels
            ' Bytes per second is SamplingRate*4 for the same four-byte frame.
            .Write(SamplingRate) : .Write(SamplingRate * 4) '8 - sampling rate and bytes per second
            .Write(CShort(4)) 'bytes per sample frame
            .Write(CShort(16)) : .Write("d"c) : .Write("a"c) : .Write("t"c) : .Write("a"c)
            ' The data size must match the samples written below; a value of Ear other than l, L,
            ' r or R writes the header but no frames.
            .Write((SSSS.Length - 1) * 4)
            'LCV goes from 0 to (SSSS.Length - 2), so that no value is saved twice !
            Try
                ' Exact string comparison, so this path is taken only when the caller passes the
                ' full path built from the current directory; the additional-signal file places
                ' the ear's signal in the opposite frame slot from the general case below.
                If filename = System.IO.Directory.GetCurrentDirectory() & "\AdditionalSignals\_AdditionalSignal.wav" Then
                    If PRISAREN_MAIN.Ear = "r" Or PRISAREN_MAIN.Ear = "R" Then
                        For LCV = 0 To SSSS.Length - 2
                            ' CShort rounds 32767*x and throws OverflowException once |x| goes
                            ' past about 1.00002, which lands in the Catch below; the file then
                            ' keeps the frames written up to that point.
                            .Write(CShort(32767 * SSSS(LCV))) : .Write(CShort(0))
                        Next
                    End If
                    If PRISAREN_MAIN.Ear = "l" Or PRISAREN_MAIN.Ear = "L" Then
                        For LCV = 0 To SSSS.Length - 2
                            .Write(CShort(0)) : .Write(CShort(32767 * SSSS(LCV)))
                        Next
                    End If
                ElseIf filename = System.IO.Directory.GetCurrentDirectory() & "\Calibration_Tone_16B.wav" Then
                    ' The calibration tone is the only case that writes both signals, SSSS in the
                    ' first slot of each frame and TTTT in the second.
                    For LCV = 0 To SSSS.Length - 2
                        .Write(CShort(32767 * SSSS(LCV))) : .Write(CShort(32767 * TTTT(LCV)))
                    Next
                Else
                    If PRISAREN_MAIN.Ear = "l" Or PRISAREN_MAIN.Ear = "L" Then
                        For LCV = 0 To SSSS.Length - 2
                            .Write(CShort(32767 * SSSS(LCV))) : .Write(CShort(0))
                        Next
                    End If
                    If PRISAREN_MAIN.Ear = "r" Or PRISAREN_MAIN.Ear = "R" Then
                        For LCV = 0 To SSSS.Length - 2
                            .Write(CShort(0)) : .Write(CShort(32767 * SSSS(LCV)))
                        Next
                    End If
                End If
            Catch
                MsgBox("Level you requested cannot be acheived without increasing" & vbCrLf _
                & "the maximum output voltage from your system", , "PRISAREN warning message")
            Finally
                ' Finally closes the writer and stream on both the normal and the overflow path,
                ' so the file is released either way.
                writer1.Close()
                filew.Close()
            End Try

        End With
    End Function

    ''' <summary>
    ''' Untyped parameters arrive as Object and are converted where they are used. NoiseType picks
    ''' the destination folder: equal frequencies give PrevNoise; a difference rounding to 0.01
    ''' gives LPNoise or TENSPLNoise, with TEN taking precedence when both flags are set since it is
    ''' tested second; anything else gives Noise. BekNoise is called in every case.
    ''' </summary>
    Sub halas(ByVal SamplingRate, ByVal LFrequency, ByVal HFrequency, ByVal NoiseDuration, ByVal Bandwidth, ByVal CentreFDirection)
        Dim NoiseType As String = ""
        ' Pre-sized to duration*rate + 1, but the array from BekNoise replaces it on the next
        ' assignment.
        Dim Noise(0 To NoiseDuration * SamplingRate) As Double
        If HFrequency = LFrequency Then : NoiseType = "PrevNoise"
        Else
            If Math.Round(HFrequency - LFrequency, 2) = 0.01 Then
                If PRISAREN_MAIN.LowPassNoisePresent Then : NoiseType = "LPNoise" : End If
                If PRISAREN_MAIN.TENSPLNoisePresent Then : NoiseType = "TENSPLNoise" : End If
            Else : NoiseType = "Noise"
            End If
        End If
        Noise = BekNoise(SamplingRate, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection)
        If NoiseType = "LPNoise" Then
            ' The info writer's True return value becomes NoiseReady, which gates the save below.
            NoiseReady = CreateLowPassNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        ElseIf NoiseType = "TENSPLNoise" Then
            NoiseReady = CreateTENSPLNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        Else : NoiseReady = CreateNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        End If
        NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ."
        ' Refresh and ValidateChildren repaint the form so the new status text shows before the
        ' long save starts.
        Me.Refresh()
        ValidateChildren()
        NoiseCalculation.Refresh()

        ' The text was set just above, so this test depends on NoiseReady, which the info-file functions
        ' set to True when they return.
        If NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ." And NoiseReady Then
            Me.Refresh()
            ValidateChildren()
            NoiseCalculation.Refresh()
            SaveNoiseFile(Noise, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
            Noise = Nothing
        End If
        ' The form is hidden and disabled whether or not the save ran.
        Me.Visible = False : Me.Enabled = False
    End Sub

    ''' <summary>
    ''' TEN path: BekNoise_TEN, then the TEN description into TENSPLNoise, then SaveNoiseFile, which
    ''' writes the TEN WAV only when PRISAREN_MAIN.TENSPLNoisePresent is set.
    ''' </summary>
    Sub TENSPLNoiseGeneration(ByVal SamplingRate, ByVal LFrequency, ByVal HFrequency, ByVal NoiseDuration, ByVal Bandwidth, ByVal CentreFDirection)
        Dim NoiseType As String = ""
        Dim Noise(0 To NoiseDuration * SamplingRate) As Double
        NoiseType = "TENSPLNoise"
        Noise = BekNoise_TEN(SamplingRate, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection)
        NoiseReady = CreateTENSPLNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ."
        Me.Refresh()
        ValidateChildren()
        NoiseCalculation.Refresh()
        If NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ." And NoiseReady Then
            Me.Refresh()
            ValidateChildren()
            NoiseCalculation.Refresh()
            SaveNoiseFile(Noise, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
            Noise = Nothing
        End If
        Me.Visible = False : Me.Enabled = False
    End Sub

    ''' <summary>
    ''' Low-pass path: BekNoise_LowPass, the low-pass description, then SaveNoiseFile, which writes
    ''' the low-pass WAV only when PRISAREN_MAIN.LowPassNoisePresent is set.
    ''' </summary>
    Sub LowPassNoiseGeneration(ByVal SamplingRate, ByVal LFrequency, ByVal HFrequency, ByVal NoiseDuration, ByVal Bandwidth, ByVal CentreFDirection)
        Dim NoiseType As String = ""
        Dim Noise(0 To NoiseDuration * SamplingRate) As Double
        NoiseType = "LPNoise"
        Noise = BekNoise_LowPass(SamplingRate, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection)
        NoiseReady = CreateLowPassNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ."
        Me.Refresh()
        ValidateChildren()
        NoiseCalculation.Refresh()
        If NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ." And NoiseReady Then
            Me.Refresh()
            ValidateChildren()
            NoiseCalculation.Refresh()
            SaveNoiseFile(Noise, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
            Noise = Nothing
        End If
        Me.Visible = False : Me.Enabled = False
    End Sub

    ''' <summary>
    ''' Swept-noise path into the Noise folder; it saves through SaveNoiseFile_BekedyNoise, which
    ''' writes nothing unless HFrequency exceeds LFrequency by more than 0.1.
    ''' </summary>
    Sub MakeBekesyNoise(ByVal SamplingRate, ByVal LFrequency, ByVal HFrequency, ByVal NoiseDuration, ByVal Bandwidth, ByVal CentreFDirection)
        Dim NoiseType As String = ""
        Dim Noise(0 To NoiseDuration * SamplingRate) As Double
        NoiseType = "Noise"
        Noise = BekNoise(SamplingRate, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection)
        NoiseReady = CreateNoiseInfoFile(LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
        NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ."
        Me.Refresh()
        ValidateChildren()
        NoiseCalculation.Refresh()
        If NoiseCalculation.Text = " . . .  and  saving  noise  file(s).  Please  wait . . ." And NoiseReady Then
            Me.Refresh()
            ValidateChildren()
            NoiseCalculation.Refresh()
            SaveNoiseFile_BekedyNoise(Noise, LFrequency, HFrequency, NoiseDuration, Bandwidth, CentreFDirection, NoiseType)
            Noise = Nothing
        End If
        Me.Visible = False : Me.Enabled = False
    End Sub

    ''' <summary>
    ''' Busy-waits on DateTime ticks (100 ns each), holding the calling thread and the UI for the
    ''' whole wait; duration 50 waits until 500000 ticks have passed.
    ''' </summary>
    Public Function pause(ByVal duration As Long) As Boolean
        'Duration is in milliseconds.
        Dim LCV As Long, count As Long, HighCut As Long
        count = 10000 ' The number of ticks per millisecond =10000.
        LCV = System.DateTime.Now.Ticks
        HighCut = LCV + (duration * count)
        While (LCV < HighCut)
            LCV = System.DateTime.Now.Ticks
        End While

    End Function
    Private Sub NoiseCalculation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoiseCalculation.Click

    End Sub

    ''' <summary>
    ''' Makes PinkNoiseNPTS samples of band-limited noise whose bin magnitude falls as 1/sqrt(k +
    ''' 1), so power falls as 1/(k + 1) between AddSigs' low and high cutoffs, with random phases
    ''' and a conjugate mirror. The transform length is the next power of two at or above
    ''' PinkNoiseNPTS + 10000, samples 5001..PinkNoiseNPTS + 5000 of the real output are kept, and
    ''' the result is scaled to a peak of 0.9.
    ''' </summary>
    Function GeneratePinkNoise(ByVal PinkNoiseNPTS As Integer) As Double()

        Dim PinkNoise() As Double
        Dim Nyquist As Double, LowCut As Double, arg1 As Double, arg2 As Double, HighCut As Double
        Dim sigreal(), PowerSpectrum(), Phases() As Double, CutOff As Integer
        Dim FrequencyInt As Integer
        Dim LowCutCycles, HighCutCycles As Integer
        ' Reads PRISAREN_MAIN's current sampling rate, not the field copied at form creation.
        Nyquist = PRISAREN_MAIN.SamplingRate / 2 'samples per second -> samples per cycle
        LowCut = AddSigs.LowCutoffFrequencyOfBandOfPinkNoise : HighCut = AddSigs.HighCutoffFrequencyOfBandOPinkfNoise
        ' Example: 65536 + 10000 = 75536, log2 ≈ 16.2, so the ceiling is 17 and FrequencyInt =
        ' 131072, with CutOff = 65536 bins up to Nyquist.
        FrequencyInt = CInt(Math.Pow(2, Math.Ceiling(Log2(((PinkNoiseNPTS + 10000))))))
        CutOff = CInt(FrequencyInt / 2)
        ReDim sigreal(0 To FrequencyInt), PinkNoise(0 To PinkNoiseNPTS), Phases(0 To FrequencyInt)
        Dim VTempx(0 To FrequencyInt), VTempy(0 To FrequencyInt) As Double
        Dim VTempOmega(0 To (2 * FrequencyInt)) As Double, Z0(0 To (2 * FrequencyInt)) As Double
        ReDim PowerSpectrum(0 To FrequencyInt)

        arg1 = LowCut : arg2 = HighCut
        ' With cutoffs of 100 and 8000 Hz at 44100 Hz: 100*65536/22050 = 297.2 gives 297 and
        ' 8000*65536/22050 = 23777.2 gives 23777. HighCutCycles must not pass CutOff or the mirror
        ' index falls outside the array.
        LowCutCycles = arg1 * CutOff / Nyquist : HighCutCycles = arg2 * CutOff / Nyquist

        For LCV = 1 To FrequencyInt
            VTempx(LCV) = 0 : VTempy(LCV) = 0
        Next LCV ' LCV
        For LCV = LowCutCycles To HighCutCycles
            Phases(LCV + 1) = (Rnd() * (2 * Math.PI))
            Phases(FrequencyInt - LCV + 1) = -1 * Phases(LCV + 1)
        Next LCV

        For LCV2 = LowCutCycles To HighCutCycles
            ' Magnitude sqrt(1/(k + 1)): bin 297 gets about 0.058. The sine parts go to VTempx and
            ' the cosine parts to VTempy, which are laid out as imaginary and real below.
            VTempx(LCV2 + 1) = Math.Sin(Phases(LCV2 + 1)) * Math.Sqrt(1 / (LCV2 + 1))
            VTempx(FrequencyInt - LCV2 + 1) = Math.Sin(Phases(FrequencyInt - LCV2 + 1)) * Math.Sqrt(1 / (LCV2 + 1))

            VTempy(LCV2 + 1) = Math.Cos(Phases(LCV2 + 1)) * Math.Sqrt(1 / (LCV2 + 1))
            VTempy(FrequencyInt - LCV2 + 1) = Math.Cos(Phases(FrequencyInt - LCV2 + 1)) * Math.Sqrt(1 / (LCV2 + 1))
        Next LCV2

        For LCV = 1 To FrequencyInt
            VTempOmega(2 * LCV - 1) = VTempy(LCV) : VTempOmega(2 * LCV) = VTempx(LCV)
        Next

        ' Z0 is VTempOmega itself after the in-place transform.
        Z0 = fft(VTempOmega, FrequencyInt, -1)
        For LCV = 1 To FrequencyInt
            ' Despite its name, PowerSpectrum holds the real part of the inverse transform, that
            ' is the time samples.
            PowerSpectrum(LCV) = Z0(2 * LCV - 1)
        Next

        ' The window of kept samples, 5001..PinkNoiseNPTS + 5000, always fits because FrequencyInt
        ' is at least PinkNoiseNPTS + 10000.
        For LCV = (5000 + 1) To (PinkNoiseNPTS + 5000)
            PinkNoise(LCV - 5000) = PowerSpectrum(LCV)
        Next LCV

        Dim PinkNoiseMax As Double = FindMax(PinkNoise)
        For LCV = 1 To PinkNoise.Length - 1
            PinkNoise(LCV) = (0.9 * PinkNoise(LCV) / PinkNoiseMax)
        Next LCV

        Return PinkNoise

    End Function

    ''' <summary>
    ''' Same method as GeneratePinkNoise but with unit magnitude across LFrequency..HFrequency and a
    ''' peak of 0.99. Nyquist comes from the SamplingRate field; the SpmlingRate parameter is not
    ''' read here.
    ''' </summary>
    Function GenerateBandNoise(ByVal SpmlingRate As Integer, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal BandOfNoiseNPTS As Integer) As Double()

        Dim Nyquist As Double = SamplingRate / 2
        ' Out-of-range cutoffs only raise a message and generation still goes on, so the index
        ' limits noted in GeneratePinkNoise still apply.
        If LFrequency < 1 Or HFrequency >= Nyquist Then : MsgBox("Low cutoff frequency should be greater than 1 Hz and high cutoff frequency should be less than " & Convert.ToString(Nyquist - 1) & " Hz.", , "AM FM warning message") : End If

        Dim PinkNoise() As Double
        Dim LowCut As Double, HighCut As Double
        Dim sigreal(), Phases() As Double, CutOff As Integer
        Dim FrequencyInt As Integer
        Dim LowCutCycles, HighCutCycles As Integer
        ReDim PinkNoise(0 To BandOfNoiseNPTS)
        FrequencyInt = CInt(Math.Pow(2, Math.Ceiling(Log2(((BandOfNoiseNPTS + 10000))))))
        CutOff = CInt(FrequencyInt / 2)
        ReDim sigreal(0 To FrequencyInt), Phases(0 To FrequencyInt)
        Dim VTempx(0 To FrequencyInt), VTempy(0 To FrequencyInt) As Double
        Dim VTempOmega(0 To (2 * FrequencyInt)) As Double
        LowCut = LFrequency : HighCut = HFrequency 'note they here coincide to double cutoff frequency.In our case all is expressed in Hz (not in rad/sec)
        ' With 65536 points the transform is 131072 long: 500 Hz at 44100 Hz gives 500*65536/22050
        ' = 1486.1, so 1486.
        LowCutCycles = LowCut * CutOff / Nyquist : HighCutCycles = HighCut * CutOff / Nyquist
        For LCV = 1 To FrequencyInt
            VTempx(LCV) = 0 : VTempy(LCV) = 0
        Next LCV ' LCV
        For LCV = LowCutCycles To HighCutCycles
            Phases(LCV + 1) = (Rnd() * (2 * Math.PI))
            Phases(FrequencyInt - LCV + 1) = -1 * Phases(LCV + 1)
        Next LCV
        For LCV2 = LowCutCycles To HighCutCycles
            VTempx(LCV2 + 1) = Math.Sin(Phases(LCV2 + 1)) * 1
            VTempx(FrequencyInt - LCV2 + 1) = Math.Sin(Phases(FrequencyInt - LCV2 + 1)) * 1

            VTempy(LCV2 + 1) = Math.Cos(Phases(LCV2 + 1)) * 1
            VTempy(FrequencyInt - LCV2 + 1) = Math.Cos(Phases(FrequencyInt - LCV2 + 1)) * 1
        Next LCV2
        For LCV = 1 To FrequencyInt
            VTempOmega(2 * LCV - 1) = VTempy(LCV) : VTempOmega(2 * LCV) = VTempx(LCV)
        Next
        ' The large spectrum arrays are dropped as soon as they are no longer needed, so the GC
        ' can reclaim them before the next allocation of FrequencyInt size.
        VTempx = Nothing : VTempy = Nothing : Phases = Nothing
        Dim VTempOmega_out(0 To (2 * FrequencyInt)) As Double
        VTempOmega_out = fft(VTempOmega, FrequencyInt, -1)
        VTempOmega = Nothing
        Dim PowerSpectrum1(0 To FrequencyInt) As Double
        For LCV = 1 To FrequencyInt
            PowerSpectrum1(LCV) = VTempOmega_out(2 * LCV - 1)
        Next
        For LCV = (5000 + 1) To (BandOfNoiseNPTS + 5000)
            PinkNoise(LCV - 5000) = PowerSpectrum1(LCV)
        Next LCV
        PowerSpectrum1 = Nothing
        Dim PinkNoiseMax As Double = FindMax(PinkNoise)
        For LCV = 1 To PinkNoise.Length - 1
            PinkNoise(LCV) = (0.99 * PinkNoise(LCV) / PinkNoiseMax)
        Next LCV

        Return PinkNoise

    End Function

    ''' <summary>
    ''' Joins GenerateBandNoise chunks of 65536 points, each tapered by OlFun.Hanning, into one
    ''' buffer, shifting each chunk back by 1000 per chunk so that neighbours overlap and add. The
    ''' buffer is then cut to BandOfNoiseNPTS + 1 values and tapered again; two extra chunks cover
    ''' the overlap loss.
    ''' </summary>
    Function GenerateLongDurationBandOfNoise(ByVal SpmlingRate As Integer, ByVal LFrequency As Double, ByVal HFrequency As Double, ByVal BandOfNoiseNPTS As Integer) As Double()

        Dim LCV, VTempLCV, LSH, SplicementsNum As Integer

        Dim Len As Integer = CInt(Math.Pow(2, 16))
        ' Example: 100000 points gives Ceiling(1.53) + 2 = 4 chunks and a buffer of 0..262144.
        SplicementsNum = Math.Ceiling(BandOfNoiseNPTS / Len) + 2
        Dim LongDurationBandOfNoiseNPTS(0 To (SplicementsNum * Len)) As Double, ShortPinkNoise(0 To Len) As Double, ShortPinkNoiseOut() As Double
        LCV = 0
        While SplicementsNum > 0
            ShortPinkNoise = GenerateBandNoise(SpmlingRate, LFrequency, HFrequency, Len)
            ShortPinkNoiseOut = OlFun.Hanning(SamplingRate, ShortPinkNoise, 2000)

            For VTempLCV = 0 To ShortPinkNoiseOut.Length - 1

                If LCV = 0 Then
                    LongDurationBandOfNoiseNPTS(VTempLCV + (LCV * (ShortPinkNoiseOut.Length - 1))) = ShortPinkNoiseOut(VTempLCV)
                Else
                    ' Chunk LCV starts at LCV*(L - 1) - 1000*LCV, where L is the tapered chunk's
                    ' length. If L stays 65537, chunk LCV starts at 64536*LCV, so neighbours share
                    ' 1001 samples, and chunk 3 in the example ends at 259144, inside the buffer.
                    LSH = VTempLCV + (LCV * (ShortPinkNoiseOut.Length - 1)) - 1000 * (LCV)
                    LongDurationBandOfNoiseNPTS(LSH) = LongDurationBandOfNoiseNPTS(LSH) + ShortPinkNoiseOut(VTempLCV)
                End If

            Next VTempLCV
            LCV = LCV + 1
            SplicementsNum = SplicementsNum - 1
        End While

        ReDim Preserve LongDurationBandOfNoiseNPTS(0 To (BandOfNoiseNPTS))
        LongDurationBandOfNoiseNPTS = OlFun.Hanning(SamplingRate, LongDurationBandOfNoiseNPTS, 2000)
        Return LongDurationBandOfNoiseNPTS

    End Function
    ''' <summary>
    ''' Same splicing as GenerateLongDurationBandOfNoise, with GeneratePinkNoise chunks (peak 0.9)
    ''' instead of flat-band ones.
    ''' </summary>
    Function GenerateLongDurationPinkNoise(ByVal PinkNoiseNPTS As Integer) As Double()

        Dim LCV, VTempLCV, LSH, SplicementsNum As Integer

        Dim Len As Integer = CInt(Math.Pow(2, 16))
        SplicementsNum = Math.Ceiling(PinkNoiseNPTS / Len) + 2
        Dim LongDurationPinkNoiseNPTS(0 To (SplicementsNum * Len)) As Double, ShortPinkNoise(0 To Len) As Double, ShortPinkNoiseOut() As Double
        LCV = 0
        While SplicementsNum > 0
            ShortPinkNoise = GeneratePinkNoise(Len)
            ShortPinkNoiseOut = OlFun.Hanning(SamplingRate, ShortPinkNoise, 2000)

            For VTempLCV = 0 To ShortPinkNoiseOut.Length - 1

                If LCV = 0 Then
                    LongDurationPinkNoiseNPTS(VTempLCV + (LCV * (ShortPinkNoiseOut.Length - 1))) = ShortPinkNoiseOut(VTempLCV)
                Else
                    LSH = VTempLCV + (LCV * (ShortPinkNoiseOut.Length - 1)) - 1000 * (LCV)
                    LongDurationPinkNoiseNPTS(LSH) = LongDurationPinkNoiseNPTS(LSH) + ShortPinkNoiseOut(VTempLCV)
                End If

            Next VTempLCV
            LCV = LCV + 1
            SplicementsNum = SplicementsNum - 1
        End While

        ReDim Preserve LongDurationPinkNoiseNPTS(0 To (PinkNoiseNPTS))
        LongDurationPinkNoiseNPTS = OlFun.Hanning(SamplingRate, LongDurationPinkNoiseNPTS, 2000)
        Return LongDurationPinkNoiseNPTS

    End Function
    ''' <summary>
    ''' Joins full BekNoise_TEN runs of 65536 samples' duration with the same 1000-per-chunk back
    ''' shift and OlFun.Hanning taper, then cuts the result to SamplingRate*NoiseDuration + 1 values
    ''' and tapers again. The parameters are untyped and so is the return value.
    ''' </summary>
    Function GenerateLongDurationTENNoise(ByVal SamplingRate, ByVal LFrequency, ByVal HFrequency, ByVal NoiseDuration, ByVal Bandwidth, ByVal CentreFDirection)

        Dim LCV, VTEMPLCV, LSH, TotalNumberOfSplicements As Integer

        Dim TotalNumberOfData_In_Samples As Integer = SamplingRate * NoiseDuration
        Dim Len As Integer = CInt(Math.Pow(2, 16))
        ' Example: 10 s at 44100 Hz is 441000 samples, Ceiling(6.73) + 1 = 8 chunks, and the
        ' buffer runs 0..8*65536 + 100000 = 624288.
        TotalNumberOfSplicements = Math.Ceiling(TotalNumberOfData_In_Samples / Len) + 1
        Dim LongDurationTENNoiseNPTS(0 To ((TotalNumberOfSplicements * Len) + 100000)) As Double, ShortTENNoise(0 To Len) As Double, ShortTENNoiseOut() As Double

        'Calculate the noise splicements and add them together with an overlap

        LCV = 0
        While TotalNumberOfSplicements > 0

            ' Each chunk is a full BekNoise_TEN run of Len/SamplingRate seconds (65536/44100 ≈
            ' 1.49 s). Each run shows this form, drives the progress bar and sets NoiseReady.
            ShortTENNoise = BekNoise_TEN(SamplingRate, LFrequency, HFrequency, (Len / SamplingRate), Bandwidth, CentreFDirection)
            ' Writes each chunk's RMS from OlFun.RMS to the console.
            Console.WriteLine(OlFun.RMS(ShortTENNoise))
            ShortTENNoiseOut = OlFun.Hanning(SamplingRate, ShortTENNoise, 2000)

            For VTEMPLCV = 0 To ShortTENNoiseOut.Length - 1
                If LCV = 0 Then
                    LongDurationTENNoiseNPTS(VTEMPLCV + (LCV * (ShortTENNoiseOut.Length - 1))) = ShortTENNoiseOut(VTEMPLCV)
                Else
                    ' A BekNoise_TEN run for 65536 samples has 63 splicements and a length of
                    ' 66561. If the taper keeps that length, chunk LCV starts at 65560*LCV, and
                    ' chunk 7 in the example ends at 525480, within the buffer.
                    LSH = VTEMPLCV + (LCV * (ShortTENNoiseOut.Length - 1)) - 1000 * (LCV)
                    LongDurationTENNoiseNPTS(LSH) = LongDurationTENNoiseNPTS(LSH) + ShortTENNoiseOut(VTEMPLCV)
                End If
            Next VTEMPLCV
            LCV = LCV + 1
            TotalNumberOfSplicements = TotalNumberOfSplicements - 1
        End While

        ' ReDim Preserve keeps the first TotalNumberOfData_In_Samples + 1 values and drops the
        ' spare tail.
        ReDim Preserve LongDurationTENNoiseNPTS(0 To TotalNumberOfData_In_Samples)

        LongDurationTENNoiseNPTS = OlFun.Hanning(SamplingRate, LongDurationTENNoiseNPTS, 2000)
        Return LongDurationTENNoiseNPTS

    End Function

End Class
