Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BENMGT

    Partial Public Structure M_BEN_FTE_TBL
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width record layout. Field order and each SizeConst fix the column positions in
        ''' the text line, so reordering or resizing a field shifts every later column. At one byte
        ''' per char the record is 697 long: 29 for the leading items, 640 for four groups of twenty
        ''' 8-char slots, and 28 for the trailing flags and audit items.
        ''' </summary>
        Private Structure QDBIStruct
            '''<sum>Item ByFt-Dist; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend BftDist() As Char
            '''<sum>Item ByFt-Bu-No; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftBuNo() As Char
            '''<sum>Item ByFt-Alloc-Opt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftAllocOpt() As Char
            '''<sum>Item ByFt-Alloc-Ext; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftAllocExt() As Char
            '''<sum>Item ByFt-Type; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftType() As Char
            '''<sum>Item ByFt-Plan; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BftPlan() As Char
            '''<sum>Item ByFt-Level; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BftLevel() As Char
            '''<sum>Item ByFt-Date-Start; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftDateStart() As Char
            '''<sum>Item ByFt-Empx-Amt-Flag; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftEmpxAmtFlag() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_1() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_2() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_3() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_4() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_5() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_6() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_7() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_8() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_9() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_10() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_11() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_12() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_13() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_14() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_15() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_16() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_17() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_18() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_19() As Char
            '''<sum>Item ByFt-Ben-Fte-Lo; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteLo_20() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_1() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_2() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_3() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_4() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_5() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_6() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_7() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_8() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_9() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_10() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_11() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_12() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_13() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_14() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_15() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_16() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_17() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_18() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_19() As Char
            '''<sum>Item ByFt-Ben-Fte-Hi; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenFteHi_20() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_1() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_2() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_3() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_4() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_5() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_6() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_7() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_8() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_9() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_10() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_11() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_12() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_13() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_14() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_15() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_16() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_17() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_18() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_19() As Char
            '''<sum>Item ByFt-Ben-Empe-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmpeAmt_20() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_1() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_2() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_3() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_4() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_5() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_6() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_7() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_8() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_9() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_10() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_11() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_12() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_13() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_14() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_15() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_16() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_17() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_18() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_19() As Char
            '''<sum>Item ByFt-Ben-Empr-Amt; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftBenEmprAmt_20() As Char
            '''<sum>Item ByFt-Rfu-Flag-3; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftRfuFlag3() As Char
            '''<sum>Item ByFt-Rfu-Flag-4; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BftRfuFlag4() As Char
            '''<sum>Item ByFt-Audit-Date; Type Date.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftAuditDate() As Char
            '''<sum>Item ByFt-Audit-Time; Type HoursMinutes.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftAuditTime() As Char
            '''<sum>Item ByFt-Audit-Id; Type Text.</sum>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BftAuditId() As Char
            '''<sumary>As String for the structure.</summary>
            Friend Function AsString() As String
                ' mStr is assigned only inside the Try. Any failure throws before the Return.
                Dim mStr As String
                Try

                    ' tSize sets both the unmanaged allocation and the copy length, so the two
                    ' always match.
                    Dim tSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(tSize)
                    Try
                        ' This marshals each ByValArray field into its fixed slot. The order of the
                        ' fields above decides where each value lands in the buffer.
                        Marshal.StructureToPtr(Me, buffer, True)
                        ' The bytes are copied into a managed array so the unmanaged buffer can be
                        ' released before the string is built.
                        Marshal.Copy(buffer, byteArray, 0, tSize)
                    Finally
                        ' The Finally frees the buffer after the copy, because byteArray is the only
                        ' copy of the record bytes, and also when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    ' Each byte becomes one char through Chr, so the line length equals the
                    ' marshaled byte count. Bytes above 127 map through the system ANSI code page.
                    mStr = ByteArrayToString(byteArray)
                Catch e As Exception
                    ' MsgBox blocks until the user dismisses it. It runs before the rethrow, so
                    ' the failure is shown even if a caller later catches the exception.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The caller receives an ApplicationException whose text carries the original
                    ' message and stack trace as strings, and the original exception is not
                    ' attached.
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                ' This is reached only when the Try succeeds, because every failure path above
                ' throws.
                Return mStr
            End Function

            '''<sumary>Populates the structure with the specified string.</summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' mDStruct is assigned only on success, because failures throw before the Return.
                Dim mDStruct As QDBIStruct
                Try
                    Dim mSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the string as ANSI bytes plus a terminating null.
                    ' PtrToStructure then reads a full record's worth of bytes from that buffer,
                    ' so a shorter str is padded with blanks to the full record length.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mSize)))
                    ' PtrToStructure copies the unmanaged bytes into new managed char arrays, so
                    ' the result does not depend on the buffer after this call.
                    mDStruct = CType(Marshal.PtrToStructure(buffer, Me.[GetType]), QDBIStruct)
                    ' The buffer can be released only after PtrToStructure has finished reading
                    ' it.
                    Marshal.FreeHGlobal(buffer)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                ' This is reached only after a successful read, because failures throw.
                Return mDStruct
            End Function

            ''' <summary>
            ''' Converts the raw record bytes into a text line of the same length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Both branches assign mStr, so the Return always has a value when no exception
                ' occurs.
                Dim mStr As String
                Try
                    ' This size is only needed for the blank fallback below.
                    Dim mSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray IsNot Nothing Then
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        mStr = sb.ToString
                    Else
                        ' When there are no bytes, this returns a blank line of record length, so
                        ' callers always get a fixed-width string.
                        mStr = New String(CChar(Space(1)), mSize)
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return mStr
            End Function

            ''' <summary>
            ''' Converts text into UTF-16 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, two bytes per char. That is
                    ' twice the length of the one-byte-per-char record used by AsString and
                    ' FromString.
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure

    Partial Public Structure M_BEN_STATUS
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData hold caller data outside the record layout. Neither one is written to
        ''' or read from a record line.
        ''' </summary>
        Public Tag As Object : Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this structure sets IsDirty, so its value depends entirely on the caller.
        ''' </summary>
        Public IsDirty As Boolean
        '''<sum>Item BbsDist; Type Text.</sum>
        Public BbsDist As String


        '''<sum>Item Bbs-Status; Type Text.</sum>
        Public BbsStatus As String


        '''<sum>Item Bbs-Audit-Date; Type Date.</sum>
        Public BbsAuditDate As DateTime


        '''<sum>Item Bbs-Audit-Time; Type HoursMinutes.</sum>
        Public BbsAuditTime As Integer


        '''<sum>Item Bbs-Audit-Id; Type Text.</sum>
        Public BbsAuditId As String


        '''<sum>Item Bbs-Name; Type Text.</sum>
        Public BbsName As String


        '''<sum>Item Bbs-Name-Abbr; Type Text.</sum>
        Public BbsNameAbbr As String


        '''<sum>Instantiates an instance of the structure M_BEN_STATUS and initializes fields.</sum>
        Public Sub New(ByVal dummy As String)
            ' A Visual Basic structure cannot declare a parameterless Sub New, so the dummy
            ' argument exists only to allow this constructor and is ignored. An instance made with
            ' New M_BEN_STATUS() leaves Tag and ExtraData as Nothing.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        '''<sum>Returns the size of the structure.</sum>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' size is set in whichever branch runs, and each branch throws on failure.
            Dim size As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
            ' QDBI layout. Any other value, including Nothing or an empty string, selects the
            ' HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf reports the unmanaged marshaled size, which is the record
                    ' width. It is not the managed memory size of the instance.
                    size = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the width of the HP record layout, which can differ from the QDBI
                    ' width.
                    size = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            ' This is reached only when SizeOf succeeds, because both branches throw on failure.
            Return size
        End Function

        ''' <summary>
        ''' These shared instances exist so that Marshal.SizeOf can be called on a value. They are
        ''' not read from or written to otherwise.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

    End Structure

End Class
