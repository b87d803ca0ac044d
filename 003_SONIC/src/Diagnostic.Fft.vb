' Computes a fixed-point radix-2 FFT over Integer arrays, reading its input from the form's REX
' and IMX arrays and writing the spectrum back to them. Samples are copied into the working arrays
' fr and fi and reordered by bit reversal. Butterfly stages then combine them, taking twiddles
' from a 3/4-wave sine table scaled to Int32 full scale. With one channel, the real samples are
' packed two per complex point, and a half-wave table separates the packed result. With two
' channels, the result is copied through.
Partial Public Class Diagnostic
    Inherits System.Windows.Forms.Form

    Private Sub FFT_CALC_basic_int32(ByVal N2 As Short, ByVal Chans As Short)
        Dim SinTable() As Integer
        Dim fi() As Integer
        Dim fr() As Integer
        Dim mirror, fiDiffRev, fiDiff, fiSum, istep, jj, kk, mmax As Integer
        ' N counts complex points: one channel packs N2 real samples two to a point, so N = N2/2,
        ' while two channels give N = N2.
        Dim N As Short = CShort(N2 * Chans \ 2)
        ReDim fr(N - 1)
        ReDim fi(N - 1)
        Dim qi, qr, frDiffRev, frDiff, frSum, halfIdx, ti, tr As Integer
        Dim twiddle() As Integer
        Dim wi, wr, i1, i2 As Integer
        Dim angleIdx As Double
        Dim mIdx, iIdx As Integer
        Dim twIdx As Double
        Dim kIdx As Integer

        For i1 = 0 To N - 1
            If Chans = 1 Then
                fr(i1) = CInt(REX(2 * i1))
                fi(i1) = CInt(REX(2 * i1 + 1))
            Else
                fr(i1) = CInt(REX(i1))
                fi(i1) = CInt(IMX(i1))
            End If
        Next
        DSO_Debug("FFT TRACE", fr, fi, vbCrLf & "1a. Load fr/fi arrays. If Chans=1, seperate I samples ODD/EVEN distribution. Chans=" & Chans, "")

        ' jj holds the bit-reversed index of i2, and swapping only when i2 < jj exchanges each
        ' pair once; for example, N = 8 swaps 1 with 4 and 3 with 6.
        jj = N \ 2
        For i2 = 1 To N - 2
            If i2 < jj Then
                tr = fr(jj)
                ti = fi(jj)
                fr(jj) = fr(i2)
                fi(jj) = fi(i2)
                fr(i2) = tr
                fi(i2) = ti
            End If
            kk = N \ 2
            Do While kk <= jj
                jj = jj - kk
                kk = kk \ 2
            Loop
            jj = jj + kk
        Next
        DSO_Debug("FFT TRACE", fr, fi, vbCrLf & "1b. Decompose Time Domain Array by bit reversal sorting", "")

        ReDim SinTable(CInt(N * 3 / 4 - 1))
        For angleIdx = 0 To N * 3 / 4 - 1
            SinTable(CInt(angleIdx)) = CInt(Math.Round(Math.Sin(angleIdx * 2 * Math.PI / N) * 2147483647.0))
        Next
        DSO_Debug("FFT TRACE", SinTable, SinTable, vbCrLf & "3a.Generate FFT TWIDDLE FACTORS - Sinewave Table = 3/4 or full wave", "DEC")

        mmax = 1
        ' kk = log2(N) - 1, so N must be a power of two, and mIdx << kk steps the table by
        ' N/(2*mmax); for example, N = 8, mmax = 2, mIdx = 1 reads index 2, a quarter turn.
        kk = CInt(Math.Log(N) / Math.Log(2)) - 1
        Do While mmax < N
            istep = mmax << 1
            For mIdx = 0 To mmax - 1
                jj = mIdx << kk
                ' Offsetting by N/4 turns the sine table into cosine, and the largest index, N/2 -
                ' 1 + N/4, is why the table holds 3N/4 entries.
                wr = CInt(SinTable(CInt(jj + N / 4)) / 2)
                wi = CInt(-SinTable(jj) / 2)
                For iIdx = mIdx To N - 1 Step istep
                    jj = iIdx + mmax
                    tr = FIX_MPY32(wr, fr(jj)) - FIX_MPY32(wi, fi(jj))
                    ti = FIX_MPY32(wr, fi(jj)) + FIX_MPY32(wi, fr(jj))
                    ' The upper input is halved at every stage, matching the twiddles that were
                    ' halved above.
                    qr = CInt(fr(iIdx) / 2)
                    qi = CInt(fi(iIdx) / 2)
                    fr(jj) = qr - tr
                    fi(jj) = qi - ti
                    fr(iIdx) = qr + tr
                    fi(iIdx) = qi + ti
                Next
            Next
            kk = kk - 1
            mmax = istep
        Loop
        DSO_Debug("FFT TRACE", fr, fi, vbCrLf & "3b. FFT- Synthesize the decomposed 'N' spectra into a single frequency spectrum", "")

        ' ReDim clears REX and IMX, so it must come after the load loop that read them.
        ReDim REX(N - 1)
        ReDim IMX(N - 1)
        ReDim twiddle(CInt(N / 2))
        For twIdx = 0 To N / 2
            twiddle(CInt(twIdx)) = CInt(-Math.Round(Math.Sin(twIdx * Math.PI / N) * 2147483647.0))
        Next
        DSO_Debug("FFT TRACE", twiddle, twiddle, vbCrLf & "4/5a. Generate TWIDDLE FACTORS - Sinewave Table = 1/2 or full wave", "DEC")

        ' Two channels are I and Q, one complex signal, so the FFT above is already its spectrum.
        ' One channel's packed real samples are separated: each pass writes bin k and its mirror
        ' N-k, k = N/2 being its own mirror, and the DC bin is the sum of the two halves.
        If Chans = 1 Then
            REX(0) = 2.0 * fr(0) + 2.0 * fi(0)
            For kIdx = 1 To N \ 2
                mirror = N - kIdx
                halfIdx = N \ 2 - kIdx
                frSum = fr(kIdx) + fr(mirror)
                frDiff = fr(kIdx) - fr(mirror)
                frDiffRev = fr(mirror) - fr(kIdx)
                fiSum = fi(kIdx) + fi(mirror)
                fiDiff = fi(kIdx) - fi(mirror)
                fiDiffRev = fi(mirror) - fi(kIdx)
                REX(kIdx) = frSum + (FIX_MPY32(fiSum, -twiddle(halfIdx)) - FIX_MPY32(frDiffRev, twiddle(kIdx)))
                IMX(kIdx) = fiDiff + (FIX_MPY32(fiSum, twiddle(kIdx)) + FIX_MPY32(frDiffRev, -twiddle(halfIdx)))
                ' At kIdx = N/2 the mirror is the same bin and halfIdx is 0, so these writes
                ' replace the pair above; IMX(0) is never written and stays zero.
                REX(mirror) = frSum + (FIX_MPY32(fiSum, twiddle(halfIdx)) - FIX_MPY32(frDiff, twiddle(kIdx)))
                IMX(mirror) = fiDiffRev + (FIX_MPY32(fiSum, twiddle(kIdx)) + FIX_MPY32(frDiff, twiddle(halfIdx)))
            Next
        Else
            For kIdx = 0 To N - 1
                REX(kIdx) = fr(kIdx)
                IMX(kIdx) = fi(kIdx)
            Next
        End If
        DSO_Debug("FFT TRACE", REX, IMX, vbCrLf & "4. EVEN/ODD SEPARATION. REX() & IMX() frequency domain (size = N/2) is separated by even/odd decomposition", "")
        ' Set only after REX and IMX hold the finished spectrum.
        FFT_loaded = 1
    End Sub
End Class
