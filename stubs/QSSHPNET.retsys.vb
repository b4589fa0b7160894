' Part of the stand-in for the maker's base library (the conversions the RETSYS records call
' that stubs/QSSHPNET.vb lacks), written from those callers and the field widths they fill.
Namespace LorroZo.TELTANORNetBase
    Partial Public Module QSSHPNET

        ''' <summary>
        ''' A year widened to four digits: a two-digit year takes its century from the window of
        ''' VBStrToQDBIYear ("24" gives "2024", "87" gives "1987"), a four-digit year stays. A blank
        ''' year comes back as it came, so a blank field keeps its width. D_PERS_TRANS writes
        ''' DptServYear (2 wide in HP) through it into its 4-wide QDBI field and reads it back.
        ''' </summary>
        Public Function getFullYear(ByVal str As String) As String
            If Trim(If(str, "")) = "" Then Return If(str, "")
            Return VBStrToQDBIYear(str, "XXXX")
        End Function

    End Module
End Namespace
