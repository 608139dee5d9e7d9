' Filters 16-bit sample arrays in place with a second-order IIR (biquad) section whose
' coefficients CalcFilter derives from a filter type, gain, frequency and steepness.
' HighPassFilter first checks the length and decides whether edge smoothing fits. It recomputes
' coefficients only on the first call or when the caller says the parameters changed, then runs
' the recursion sample by sample. Optional smoothing copies the unfiltered head and tail before
' filtering and crossfades them back afterwards. The smoothing flags are saved before each call
' and restored after it, so a short buffer turns smoothing off for that call only.
Imports System.Math
Imports System.Runtime.CompilerServices

Public Class AudioTransform


    ''' <summary>
    ''' Values 1 and 8 each have two names, so CalcFilter picks its branch by value: 1 reaches the
    ''' Reverb branch and 8 the HighShelfFilter branch.
    ''' </summary>
    Public Enum FilterTypeEnum
        Reverb = 1
        LowPassFilter = 1
        HighPassFilter = 2
        BandPassFilter = 3
        Equalizer = 8
        NotchFilter = 5
        PeakEQFilter = 6
        LowShelfFilter = 7
        HighShelfFilter = 8
    End Enum

    Private Const MaxShort As Short = 32766
    Private Const MinShort As Short = -32766
    ''' <summary>
    ''' Biquad coefficients written by CalcFilter, which divides every one except _a0 by _a0. The
    ''' filter loop reads only _b0.._b2, _a1 and _a2.
    ''' </summary>
    Private _a0 As Single
    Private _a1 As Single
    Private _a2 As Single
    Private _b0 As Single
    Private _b1 As Single
    Private _b2 As Single

    Private _flgCancel As Integer
    Private _smoothLeftEnabled As Boolean
    Private _smoothRightEnabled As Boolean
    Private _smoothLength As Integer
    Private _arrayFrequency As Integer
    Private _smoothLeftSize As Integer
    Private _smoothRightSize As Integer
    Private _smLeftBuf() As Short
    Private _smRightBuf() As Short
    ''' <summary>
    ''' Copies taken by TestSizeSmooth and put back by ResetSmooth, because TestSizeSmooth may
    ''' switch both smoothing flags off for one short buffer.
    ''' </summary>
    Private _smoothLeftEnabled_Old As Boolean
    Private _smoothRightEnabled_Old As Boolean
    Private _tSize As Integer
    ''' <summary>
    ''' While True, the next HighPassFilter call recomputes coefficients whatever sameInputParams
    ''' says; it is cleared after that and set again by ResetOptimisation.
    ''' </summary>
    Private _isFirstFilterIteration As Boolean = True

    Public Sub New(ByVal sampleRate As Integer)
        _arrayFrequency = sampleRate
        _smoothLeftEnabled = False
        _smoothRightEnabled = False
    End Sub

    Public Sub ResetOptimisation()
        _isFirstFilterIteration = True
    End Sub

    ''' <summary>
    ''' Works on the caller's array, because bufInp refers to the same array object. Returns zero,
    ''' or PSQ_ERROR_INVALIDPARAM for fewer than two samples. Pass sameInputParams True only when
    ''' frequency and steepness match the previous call, since the cached coefficients are then
    ''' reused. Gain is passed as 0, so A is 1.
    ''' </summary>
    Public Function HighPassFilter(ByVal inputArray() As Short, ByVal frequency As Single, ByVal steepness As Single, ByVal sameInputParams As Boolean) As MultimediaMethods.PsqAudioErrorEnum
        Dim SampleCount As Integer
        Dim I As Integer
        Dim tmp As Single
        Dim xn1 As Single
        Dim bufInp() As Short = inputArray
        _flgCancel = 0
        SampleCount = inputArray.GetUpperBound(0) + 1
        If Not TestSize(SampleCount) Then
            Return MultimediaMethods.PsqAudioErrorEnum.PSQ_ERROR_INVALIDPARAM
        End If
        TestSizeSmooth(SampleCount)

        If _isFirstFilterIteration OrElse Not sameInputParams Then
            _isFirstFilterIteration = False
            CalcFilter(FilterTypeEnum.HighPassFilter, 0.0F, frequency, steepness)
        End If
        ' The head and tail are copied before filtering because the loop overwrites the input, and
        ' SmoothLeft and SmoothRight need the unfiltered values.
        If _smoothLeftEnabled Then SmoothLeftAlloc(bufInp, SampleCount, _smoothLength)
        If _smoothRightEnabled Then SmoothRightAlloc(bufInp, SampleCount, _smoothLength)
        ' The first two outputs treat missing history as zero: y0 = b0*x0 and y1 = b0*x1 + b1*x0 -
        ' a1*y0. xn1 and xn2 keep the raw inputs because bufInp already holds outputs.
        Dim xn2 As Single = 0.0!
        xn1 = bufInp(0)
        tmp = _b0 * bufInp(0)
        bufInp(0) = TmpNormaliseEx(tmp)
        tmp = _b0 * bufInp(1) + _b1 * xn1 - _a1 * bufInp(0)
        xn2 = xn1
        xn1 = bufInp(1)
        bufInp(1) = TmpNormaliseEx(tmp)
        For I = 2 To SampleCount - 1
            ' Direct form I: y[n] = b0 x[n] + b1 x[n-1] + b2 x[n-2] - a1 y[n-1] - a2 y[n-2]. The y
            ' terms are read back from bufInp, so the fed-back outputs are the clamped, truncated
            ' shorts.
            tmp = _b0 * bufInp(I) + _b1 * xn1 + _b2 * xn2 - _a1 * bufInp(I - 1) - _a2 * bufInp(I - 2)
            xn2 = xn1
            xn1 = bufInp(I)
            bufInp(I) = TmpNormaliseEx(tmp)
            If Not OperationBlock(I, SampleCount) Then
                Exit For
            End If
        Next I
        ' The crossfades run even after a cancelled loop, and ResetSmooth then restores any flags
        ' that TestSizeSmooth cleared.
        If _smoothLeftEnabled Then SmoothLeft(bufInp)
        If _smoothRightEnabled Then SmoothRight(bufInp, SampleCount)
        ResetSmooth()
        Fire_EndTransform()
        Return 0
    End Function

    ''' <summary>
    ''' Ends the filter loop by returning False when _flgCancel is nonzero; otherwise it returns
    ''' True.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function OperationBlock(ByVal i As Integer, ByVal size As Integer) As Boolean
        If _flgCancel Then Return False
        _tSize = size / 100
        If _tSize > 0 Then
            Dim tmp As Integer = i Mod _tSize
        End If
        Return True
    End Function

    Private Sub ResetSmooth()
        _smoothLeftEnabled = _smoothLeftEnabled_Old
        _smoothRightEnabled = _smoothRightEnabled_Old
    End Sub

    Private Sub Fire_EndTransform()
    End Sub

    ''' <summary>
    ''' Blends the first n outputs with the saved inputs using the weight fi = sin(πI/(2n)). The
    ''' weight is 0 at sample 0, which keeps its original value, and rises toward 1. With n = 4, I =
    ''' 2 gives fi ≈ 0.707, about 71% filtered and 29% original.
    ''' </summary>
    Private Sub SmoothLeft(ByVal bufInp() As Short)
        Dim I As Integer
        Dim fi As Single
        Dim tmp As Single
        For I = 0 To _smoothLeftSize - 1
            fi = CSng(Sin((PI * I) / (2 * _smoothLeftSize)))
            tmp = fi * bufInp(I) + (1 - fi) * _smLeftBuf(I)
            tmp = ToRange(tmp, MinShort, MaxShort)
            bufInp(I) = tmp
        Next I
        _smLeftBuf = Nothing
    End Sub

    Private Sub SmoothRight(ByVal bufInp() As Short, ByVal size As Integer)
        Dim I As Integer
        Dim fi As Single
        Dim tmp As Single
        For I = 0 To _smoothRightSize - 1
            fi = CSng(Sin((PI * I) / (2 * _smoothRightSize)))
            tmp = fi * bufInp(size - I - 1) + (1 - fi) * _smRightBuf(I)
            tmp = ToRange(tmp, MinShort, MaxShort)
            bufInp(size - I - 1) = tmp
        Next I
        _smRightBuf = Nothing
    End Sub

    ''' <summary>
    ''' Caps the length at half the buffer so the head and tail regions cannot overlap. For example,
    ''' 1000 requested on 600 samples gives 300.
    ''' </summary>
    Private Sub SmoothLeftAlloc(ByVal bufInp() As Short, ByVal size As Integer, ByVal SmoothSize As Integer)
        Dim I As Integer
        If SmoothSize > (size / 2) Then SmoothSize = size / 2
        _smoothLeftSize = SmoothSize
        _smLeftBuf = Array.CreateInstance(GetType(Short), SmoothSize * Runtime.InteropServices.Marshal.SizeOf(Of Short)())
        For I = 0 To SmoothSize - 1
            _smLeftBuf(I) = bufInp(I)
        Next I
    End Sub

    Private Sub SmoothRightAlloc(ByVal bufInp() As Short, ByVal size As Integer, ByVal SmoothSize As Integer)
        Dim I As Integer
        If SmoothSize > (size / 2) Then SmoothSize = size / 2
        _smoothRightSize = SmoothSize
        _smRightBuf = Array.CreateInstance(GetType(Short), SmoothSize * Runtime.InteropServices.Marshal.SizeOf(Of Short)())
        For I = 0 To SmoothSize - 1
            _smRightBuf(I) = bufInp(size - I - 1)
        Next I
    End Sub

    ''' <summary>
    ''' Clamps to ±32767, one past MaxShort and MinShort, so CShort cannot overflow, then truncates
    ''' toward zero: 40000.0 becomes 32767 and -12.9 becomes -12.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function TmpNormaliseEx(ByVal tmp As Single) As Short
        If tmp > MaxShort + 1 Then
            tmp = MaxShort + 1
        ElseIf tmp < MinShort - 1 Then
            tmp = MinShort - 1
        End If
        Return CShort(Fix(tmp))
    End Function

    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Sub TmpNormalise(ByRef bufInp() As Short, ByVal i As Integer, ByVal tmp As Single)
        If tmp > MaxShort + 1 Then
            tmp = MaxShort + 1
        ElseIf tmp < MinShort - 1 Then
            tmp = MinShort - 1
        End If
        bufInp(i) = CShort(Fix(tmp))
    End Sub

    ''' <summary>
    ''' At least two samples are needed because HighPassFilter writes bufInp(0) and bufInp(1) before
    ''' its loop.
    ''' </summary>
    Private Function TestSize(ByVal size As Integer) As Boolean
        If size <= 1 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Needs one smoothing length per enabled side plus one more if any side is on. With both sides
    ''' on and length 100, a 250-sample buffer (under 300) is filtered without smoothing.
    ''' </summary>
    Private Sub TestSizeSmooth(ByVal size As Integer)
        Dim sm As Integer = 0
        _smoothLeftEnabled_Old = _smoothLeftEnabled
        _smoothRightEnabled_Old = _smoothRightEnabled
        If _smoothLeftEnabled Then sm += _smoothLength
        If _smoothRightEnabled Then sm += _smoothLength
        If sm Then sm += _smoothLength
        If size < sm Then
            _smoothLeftEnabled = False
            _smoothRightEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' omega = 2π·freq/sampleRate, bw = steep/100 with a steep of 0 treated as 1, Q =
    ''' sin(omega)/(2·bw), and A = 10^(gain/40). Example at 44100 Hz, 1000 Hz, steep 100: Q ≈ 0.071,
    ''' and the high-pass b0 ≈ 0.995 becomes ≈ 0.929 after dividing by a0 = 1.071.
    ''' </summary>
    Public Sub CalcFilter(ByVal type As FilterTypeEnum, ByVal gain As Single, ByVal freq As Single, ByVal steep As Single)
        Dim A As Single = CSng(Pow(10, gain / 40))
        Dim bw As Single
        Dim Q As Single
        Dim alfa As Single
        Dim omega As Single = 2 * PI * freq / _arrayFrequency
        Dim sn As Single = CSng(Sin(omega))
        Dim cs As Single = CSng(Cos(omega))
        If steep = 0 Then steep = 1
        bw = steep / 100
        Q = sn / (2 * bw)
        alfa = CSng(Sqrt(((Pow(A, 2) + 1) / bw) - Pow((A - 1), 2)))
        Select Case type
            Case FilterTypeEnum.Reverb
                _b0 = (1 - cs) / 2
                _b1 = 1 - cs
                _b2 = (1 - cs) / 2
                _a0 = 1 + Q
                _a1 = -2 * cs
                _a2 = 1 - Q
            Case FilterTypeEnum.HighPassFilter
                _b0 = (1 + cs) / 2
                _b1 = -1 - cs
                _b2 = (1 + cs) / 2
                _a0 = 1 + Q
                _a1 = -2 * cs
                _a2 = 1 - Q
            Case FilterTypeEnum.BandPassFilter
                _b0 = bw * Q
                _b1 = 0
                _b2 = -bw * Q
                _a0 = 1 + Q
                _a1 = -2 * cs
                _a2 = 1 - Q
            ' The value 4 has no enum name. It selects a band-pass form whose numerator is ±Q
            ' rather than ±bw·Q.
            Case 4
                _b0 = Q
                _b1 = 0
                _b2 = -Q
                _a0 = 1 + Q
                _a1 = -2 * cs
                _a2 = 1 - Q
            Case FilterTypeEnum.NotchFilter
                _b0 = 1
                _b1 = -2 * cs
                _b2 = 1
                _a0 = 1 + Q
                _a1 = -2 * cs
                _a2 = 1 - Q
            Case FilterTypeEnum.PeakEQFilter
                _b0 = 1 + Q * A
                _b1 = -2 * cs
                _b2 = 1 - Q * A
                _a0 = 1 + Q / A
                _a1 = -2 * cs
                _a2 = 1 - Q / A
            Case FilterTypeEnum.LowShelfFilter
                _b0 = A * ((A + 1) - (A - 1) * cs + alfa * sn)
                _b1 = 2 * A * ((A - 1) - (A + 1) * cs)
                _b2 = A * ((A + 1) - (A - 1) * cs - alfa * sn)
                _a0 = (A + 1) + (A - 1) * cs + alfa * sn
                _a1 = -2 * ((A - 1) + (A + 1) * cs)
                _a2 = (A + 1) + (A - 1) * cs - alfa * sn
            Case FilterTypeEnum.HighShelfFilter
                _b0 = A * ((A + 1) + (A - 1) * cs + alfa * sn)
                _b1 = -2 * A * ((A - 1) + (A + 1) * cs)
                _b2 = A * ((A + 1) + (A - 1) * cs - alfa * sn)

                _a0 = (A + 1) - (A - 1) * cs + alfa * sn
                _a1 = 2 * ((A - 1) - (A + 1) * cs)
                _a2 = (A + 1) - (A - 1) * cs - alfa * sn
        End Select
        ' Normalise
        _b0 /= _a0
        _b1 /= _a0
        _b2 /= _a0
        _a1 /= _a0
        _a2 /= _a0
    End Sub
End Class
