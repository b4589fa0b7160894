' Converts a D_PC_CELL_VALUE record between its in-memory fields and one of two fixed-width text
' layouts, chosen by a format string. "QDBI" selects a layout that holds only some fields, using
' zero-filled, year and signed-number encodings. Any other value selects a full layout of all 22
' fields, with the amount stored as packed decimal. AsString fills the instance's sQDBIInt or
' sHPInt member field by field and returns that member's string. FromString parses text into the
' same member and copies each part into a fresh structure, so both members are shared scratch
' state that each call overwrites. The interface methods only forward to these two, and every
' failure is shown in a message box and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

        Partial Public Structure D_PC_CELL_VALUE
            Implements IMasterfileRetriever
            ' RE;PIC XX pic 99
            ' RE;PIC XX PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC X(4)
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC X(4)
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC 99
            ' RE;PIC S9(9)V99
            ' RE;PIC X(12)
            Partial Private Structure HPStruct
                ''' <summary>
                ''' Fixed-width character layout that follows the PIC lines above in order: each
                ''' ByValArray SizeConst is one field's character width, and the widths add up to 62
                ''' characters for the whole record.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstDiNo As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstYrNo As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstSsNo As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstModelNo As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstIteration As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstDiNoR As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstYrNoR As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstSsNoR As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstModelNoR As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstIterationR As Char()
                ''' <summary>
                ''' Four characters wide to match PIC X(4), unlike the two-character numeric fields
                ''' around it.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
                Friend PstRangeR As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstDiNoC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstYrNoC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstSsNoC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstModelNoC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstIterationC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
                Friend PstRangeC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstStepC As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstDist As Char()
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
                Friend PstYear As Char()
                ''' <summary>
                ''' Six characters fit S9(9)V99 packed as COMP-3: 9 + 2 = 11 digits plus one sign
                ''' nibble make 12 half-bytes, which is 6 bytes.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
                Friend PstAmount As Char()
                ''' <summary>
                ''' Twelve trailing characters for the PIC X(12) field; in the full layout AsString
                ''' writes PstRfu here, as blanks when it is unset.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
                Friend PstRfu As Char()
            End Structure
            Public Function AsString(ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.AsString
                ' Matching ignores case and surrounding blanks, so " qdbi " also selects the QDBI
                ' branch; any other text falls to the full layout.
                Dim b As String = Trim(UCase(DataFormatString))
                If (b = "QDBI") Then
                    Try
                        ' Only eight fields go into this record: the five base key parts,
                        ' PstRangeR, PstStepC and the amount. The R and C key copies, PstRangeC,
                        ' PstDist, PstYear and PstRfu are not written in this layout.
                        With sQDBIInt
                            ' The district number is widened from 2 to 3 characters by
                            ' InflateString with fill "0". Here, as for every field, a Nothing
                            ' value is replaced by spaces of the target width before conversion.
                            If PstDiNo IsNot Nothing Then .PstDiNo = QSSHPNET.InflateString(PstDiNo.PadRight(3), 3, "0", False) Else .PstDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' The 2-character year is padded to 4 and converted with the "XXXX"
                            ' pattern; FromString reverses this with QDBIYearToVBStr and "XX".
                            If PstYrNo IsNot Nothing Then .PstYrNo = QSSHPNET.VBStrToQDBIYear(PstYrNo.PadRight(4), "XXXX") Else .PstYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            If PstSsNo IsNot Nothing Then .PstSsNo = QSSHPNET.VBStrToHPStr(PstSsNo.PadRight(2), 2) Else .PstSsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstModelNo IsNot Nothing Then .PstModelNo = QSSHPNET.VBStrToHPStr(PstModelNo.PadRight(2), 2) Else .PstModelNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstIteration IsNot Nothing Then .PstIteration = QSSHPNET.VBStrToHPStr(PstIteration.PadRight(2), 2) Else .PstIteration = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstRangeR IsNot Nothing Then .PstRangeR = QSSHPNET.VBStrToHPStr(PstRangeR.PadRight(4), 4) Else .PstRangeR = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If PstStepC IsNot Nothing Then .PstStepC = QSSHPNET.VBStrToHPStr(PstStepC.PadRight(2), 2) Else .PstStepC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' PstAmount is passed without a null check and encoded by
                            ' VarToQDBISignedNum as 9 integer and 2 decimal digits, matching PIC
                            ' S9(9)V99.
                            .PstAmount = QSSHPNET.VarToQDBISignedNum(PstAmount, 9, 2)
                        End With
                        ' The string is read from the member record, which keeps these values
                        ' after the call returns.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        ' The message box shows the error and its stack trace before the rethrow.
                        ' The new ApplicationException carries the same text but does not attach
                        ' the original exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                Else
                    Try
                        With sHPInt
                            ' All 22 fields are written in PIC order. Each string is right-padded
                            ' with spaces to its width, but PadRight never shortens, so a longer
                            ' value reaches VBStrToHPStr at full length.
                            If PstDiNo IsNot Nothing Then .PstDiNo = QSSHPNET.VBStrToHPStr(PstDiNo.PadRight(2), 2) Else .PstDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstYrNo IsNot Nothing Then .PstYrNo = QSSHPNET.VBStrToHPStr(PstYrNo.PadRight(2), 2) Else .PstYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstSsNo IsNot Nothing Then .PstSsNo = QSSHPNET.VBStrToHPStr(PstSsNo.PadRight(2), 2) Else .PstSsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstModelNo IsNot Nothing Then .PstModelNo = QSSHPNET.VBStrToHPStr(PstModelNo.PadRight(2), 2) Else .PstModelNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstIteration IsNot Nothing Then .PstIteration = QSSHPNET.VBStrToHPStr(PstIteration.PadRight(2), 2) Else .PstIteration = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstDiNoR IsNot Nothing Then .PstDiNoR = QSSHPNET.VBStrToHPStr(PstDiNoR.PadRight(2), 2) Else .PstDiNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstYrNoR IsNot Nothing Then .PstYrNoR = QSSHPNET.VBStrToHPStr(PstYrNoR.PadRight(2), 2) Else .PstYrNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstSsNoR IsNot Nothing Then .PstSsNoR = QSSHPNET.VBStrToHPStr(PstSsNoR.PadRight(2), 2) Else .PstSsNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstModelNoR IsNot Nothing Then .PstModelNoR = QSSHPNET.VBStrToHPStr(PstModelNoR.PadRight(2), 2) Else .PstModelNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstIterationR IsNot Nothing Then .PstIterationR = QSSHPNET.VBStrToHPStr(PstIterationR.PadRight(2), 2) Else .PstIterationR = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstRangeR IsNot Nothing Then .PstRangeR = QSSHPNET.VBStrToHPStr(PstRangeR.PadRight(4), 4) Else .PstRangeR = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If PstDiNoC IsNot Nothing Then .PstDiNoC = QSSHPNET.VBStrToHPStr(PstDiNoC.PadRight(2), 2) Else .PstDiNoC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstYrNoC IsNot Nothing Then .PstYrNoC = QSSHPNET.VBStrToHPStr(PstYrNoC.PadRight(2), 2) Else .PstYrNoC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstSsNoC IsNot Nothing Then .PstSsNoC = QSSHPNET.VBStrToHPStr(PstSsNoC.PadRight(2), 2) Else .PstSsNoC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstModelNoC IsNot Nothing Then .PstModelNoC = QSSHPNET.VBStrToHPStr(PstModelNoC.PadRight(2), 2) Else .PstModelNoC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstIterationC IsNot Nothing Then .PstIterationC = QSSHPNET.VBStrToHPStr(PstIterationC.PadRight(2), 2) Else .PstIterationC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstRangeC IsNot Nothing Then .PstRangeC = QSSHPNET.VBStrToHPStr(PstRangeC.PadRight(4), 4) Else .PstRangeC = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If PstStepC IsNot Nothing Then .PstStepC = QSSHPNET.VBStrToHPStr(PstStepC.PadRight(2), 2) Else .PstStepC = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstDist IsNot Nothing Then .PstDist = QSSHPNET.VBStrToHPStr(PstDist.PadRight(2), 2) Else .PstDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If PstYear IsNot Nothing Then .PstYear = QSSHPNET.VBStrToHPStr(PstYear.PadRight(2), 2) Else .PstYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The amount is packed as COMP-3 with 9 integer and 2 decimal digits,
                            ' the 6-byte form sized in the layout above.
                            .PstAmount = QSSHPNET.VarToCOMP3(PstAmount, 9, 2)
                            ' The reserved 12-character tail is written only in this layout.
                            If PstRfu IsNot Nothing Then .PstRfu = QSSHPNET.VBStrToHPStr(PstRfu.PadRight(12), 12) Else .PstRfu = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End With
                        ' As in the QDBI branch, sHPInt keeps the values just set after the call.
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        ' Same report-then-rethrow handling as the QDBI branch.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                End If
            End Function
            ''' <summary>
            ''' Reached through StringToObject. It parses str into this instance's sQDBIInt or
            ''' sHPInt member, overwriting it, and builds the result in a new structure, so this
            ''' instance's own data fields are left unchanged.
            ''' </summary>
            Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_CELL_VALUE
                Try
                    ' The result starts from the structure's constructor with Nothing; in the QDBI
                    ' branch PstRfu is never assigned afterwards, so it keeps whatever that
                    ' constructor sets.
                    Dim a As D_PC_CELL_VALUE = New D_PC_CELL_VALUE(Nothing)
                    Dim dfs As String = Trim(UCase(DataFormatString))
                    If (dfs = "QDBI") Then
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' DeflateString narrows the 3-character zero-filled district back to 2
                            ' characters, reversing InflateString in AsString.
                            a.PstDiNo = QSSHPNET.DeflateString(New String(.PstDiNo), 2, "0", True)
                            a.PstYrNo = QSSHPNET.QDBIYearToVBStr(New String(.PstYrNo), "XX")
                            a.PstSsNo = QSSHPNET.HPStrToVBStr(New String(.PstSsNo))
                            a.PstModelNo = QSSHPNET.HPStrToVBStr(New String(.PstModelNo))
                            a.PstIteration = QSSHPNET.HPStrToVBStr(New String(.PstIteration))
                            ' The R and C copies, and PstDist and PstYear below, read the same
                            ' source fields as the base key (.PstDiNo, .PstYrNo, .PstRangeR), so
                            ' in this layout they all come back equal to the base values.
                            a.PstDiNoR = QSSHPNET.DeflateString(New String(.PstDiNo), 2, "0", True)
                            a.PstYrNoR = QSSHPNET.QDBIYearToVBStr(New String(.PstYrNo), "XX")
                            a.PstSsNoR = QSSHPNET.HPStrToVBStr(New String(.PstSsNo))
                            a.PstModelNoR = QSSHPNET.HPStrToVBStr(New String(.PstModelNo))
                            a.PstIterationR = QSSHPNET.HPStrToVBStr(New String(.PstIteration))
                            a.PstRangeR = QSSHPNET.HPStrToVBStr(New String(.PstRangeR))
                            a.PstDiNoC = QSSHPNET.DeflateString(New String(.PstDiNo), 2, "0", True)
                            a.PstYrNoC = QSSHPNET.QDBIYearToVBStr(New String(.PstYrNo), "XX")
                            a.PstSsNoC = QSSHPNET.HPStrToVBStr(New String(.PstSsNo))
                            a.PstModelNoC = QSSHPNET.HPStrToVBStr(New String(.PstModelNo))
                            a.PstIterationC = QSSHPNET.HPStrToVBStr(New String(.PstIteration))
                            ' PstRangeC likewise takes .PstRangeR.
                            a.PstRangeC = QSSHPNET.HPStrToVBStr(New String(.PstRangeR))
                            a.PstStepC = QSSHPNET.HPStrToVBStr(New String(.PstStepC))
                            a.PstDist = QSSHPNET.DeflateString(New String(.PstDiNo), 2, "0", True)
                            a.PstYear = QSSHPNET.QDBIYearToVBStr(New String(.PstYrNo), "XX")
                            a.PstAmount = System.Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.PstAmount), 2))
                        End With
                    Else
                        ' The full layout maps each field back from its own slot, one to one with
                        ' the order AsString writes them.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            a.PstDiNo = QSSHPNET.HPStrToVBStr(New String(.PstDiNo))
                            a.PstYrNo = QSSHPNET.HPStrToVBStr(New String(.PstYrNo))
                            a.PstSsNo = QSSHPNET.HPStrToVBStr(New String(.PstSsNo))
                            a.PstModelNo = QSSHPNET.HPStrToVBStr(New String(.PstModelNo))
                            a.PstIteration = QSSHPNET.HPStrToVBStr(New String(.PstIteration))
                            a.PstDiNoR = QSSHPNET.HPStrToVBStr(New String(.PstDiNoR))
                            a.PstYrNoR = QSSHPNET.HPStrToVBStr(New String(.PstYrNoR))
                            a.PstSsNoR = QSSHPNET.HPStrToVBStr(New String(.PstSsNoR))
                            a.PstModelNoR = QSSHPNET.HPStrToVBStr(New String(.PstModelNoR))
                            a.PstIterationR = QSSHPNET.HPStrToVBStr(New String(.PstIterationR))
                            a.PstRangeR = QSSHPNET.HPStrToVBStr(New String(.PstRangeR))
                            a.PstDiNoC = QSSHPNET.HPStrToVBStr(New String(.PstDiNoC))
                            a.PstYrNoC = QSSHPNET.HPStrToVBStr(New String(.PstYrNoC))
                            a.PstSsNoC = QSSHPNET.HPStrToVBStr(New String(.PstSsNoC))
                            a.PstModelNoC = QSSHPNET.HPStrToVBStr(New String(.PstModelNoC))
                            a.PstIterationC = QSSHPNET.HPStrToVBStr(New String(.PstIterationC))
                            a.PstRangeC = QSSHPNET.HPStrToVBStr(New String(.PstRangeC))
                            a.PstStepC = QSSHPNET.HPStrToVBStr(New String(.PstStepC))
                            a.PstDist = QSSHPNET.HPStrToVBStr(New String(.PstDist))
                            a.PstYear = QSSHPNET.HPStrToVBStr(New String(.PstYear))
                            ' COMP3ToVar unpacks the amount with the same 9 and 2 digit counts
                            ' used for packing. Option Strict Off lets its result be assigned
                            ' without an explicit conversion.
                            a.PstAmount = QSSHPNET.COMP3ToVar(New String(.PstAmount), 9, 2)
                            a.PstRfu = QSSHPNET.HPStrToVBStr(New String(.PstRfu))
                        End With
                    End If
                    ' Returned by value; because D_PC_CELL_VALUE is a structure, the caller
                    ' receives its own copy.
                    Return a
                Catch ex As Exception
                    ' Same handling as in AsString: a message box with the stack trace, then an
                    ' ApplicationException holding only that text.
                    MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' obj is ignored; the string always comes from this instance, whatever object is
            ''' passed in.
            ''' </summary>
            Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
                Return AsString(DataFormatString)
            End Function
            Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
                ' The structure result is boxed into the interface type, and casting it back to
                ' D_PC_CELL_VALUE yields a copy.
                Return FromString(str, DataFormatString)
            End Function
        End Structure
End Class
