' Part of the stand-in for the maker's base library, which can't be had: the conversions that
' the STRSYS records call and stubs/QSSHPNET.vb lacks, worked out from those callers and the
' widths of the fields they fill.
Namespace LorroZo.TELTANORNetBase
    Partial Public Module QSSHPNET

        ''' <summary>
        ''' A text field read back. With zeroFilled True the field holds a code that InflateString
        ''' widened with "0" on the left, as the QDBI layout stores a district number ("005" for
        ''' the 3-wide field): that fill is dropped again down to the code's HP width of 2 ("05"),
        ''' as DeflateString(str, 2, "0", True) does.
        ''' </summary>
        Public Function HPStrToVBStr(ByVal str As String, ByVal zeroFilled As Boolean) As String
            If Not zeroFilled Then Return HPStrToVBStr(str)
            Return DeflateString(HPStrToVBStr(str), 2, "0", True)
        End Function

    End Module
End Namespace
