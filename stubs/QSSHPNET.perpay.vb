' Part of the stand-in for the maker's base library, which can't be had: the members that the
' PERPAY records call and stubs/QSSHPNET.vb lacks, worked out from those callers and the widths
' of the fields they read.
Imports System.Runtime.CompilerServices

Namespace LorroZo.TELTANORNetBase
    Partial Public Module QSSHPNET

        ''' <summary>
        ''' The implied decimals of a rate: TXOHSERS writes each rate with 6 (VarToHPUnsignedNum(rate,
        ''' 0, 6) and VarToCOMP(rate, 0, 6)) and reads it back passing this to QDBINumToVar and
        ''' COMPToVar.
        ''' </summary>
        Public Const NOTHING_RATE_VALUE As Integer = 6

        ''' <summary>
        ''' True when a numeric field holds no digit but zero: only "0", blanks, NULs or a sign
        ''' (W2REC18 reads CarAmount as 0 without converting it then).
        ''' </summary>
        <Extension()>
        Public Function IsZeroString(ByVal chars As Char()) As Boolean
            If chars Is Nothing Then Return True
            For Each c As Char In chars
                If "0 +-".IndexOf(c) < 0 AndAlso c <> Chr(0) Then Return False
            Next
            Return True
        End Function

    End Module

    ''' <summary>
    ''' The trace channel that PYH_D_SAVE_REP reports a failed FromString through before it
    ''' rethrows; here the text goes to the trace listeners.
    ''' </summary>
    Public Module TELTANORDebug
        Public Sub SendMsgs(ByVal msg As String)
            System.Diagnostics.Trace.WriteLine(msg)
        End Sub
    End Module
End Namespace
