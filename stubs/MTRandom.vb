' Stand-in for MTRandom, the Mersenne Twister random generator the program's dice use (glRG).
' The library is not served by any registry here; this is the published MT19937 algorithm,
' with only the members the program calls.
Public Class MTRandom
    Private Const N As Integer = 624
    Private Const M As Integer = 397
    Private ReadOnly mt(N - 1) As UInteger
    Private mti As Integer = N + 1

    ''' <summary>bRandomize True seeds from the clock; False uses the algorithm's default seed 5489.</summary>
    Public Sub New(bRandomize As Boolean)
        init_genrand(If(bRandomize, CUInt(Environment.TickCount And &H7FFFFFFF), 5489UI))
    End Sub

    Private Sub init_genrand(s As UInteger)
        mt(0) = s
        For i As Integer = 1 To N - 1
            mt(i) = CUInt((1812433253UL * (mt(i - 1) Xor (mt(i - 1) >> 30)) + CULng(i)) And &HFFFFFFFFUL)
        Next
        mti = N
    End Sub

    ''' <summary>Next 32-bit value of the MT19937 sequence.</summary>
    Private Function genrand_int32() As UInteger
        Dim y As UInteger
        If mti >= N Then
            For kk As Integer = 0 To N - 1
                y = (mt(kk) And &H80000000UI) Or (mt((kk + 1) Mod N) And &H7FFFFFFFUI)
                mt(kk) = mt((kk + M) Mod N) Xor (y >> 1) Xor If((y And 1UI) = 0UI, 0UI, &H9908B0DFUI)
            Next
            mti = 0
        End If
        y = mt(mti)
        mti += 1
        y = y Xor (y >> 11)
        y = y Xor ((y << 7) And &H9D2C5680UI)
        y = y Xor ((y << 15) And &HEFC60000UI)
        y = y Xor (y >> 18)
        Return y
    End Function

    ''' <summary>A value from lo to hi, both included.</summary>
    Public Function genrand_intRange(lo As UInteger, hi As UInteger) As UInteger
        Dim span As ULong = CULng(hi) - CULng(lo) + 1UL
        Return CUInt(CULng(lo) + CULng(genrand_int32()) Mod span)
    End Function
End Class
