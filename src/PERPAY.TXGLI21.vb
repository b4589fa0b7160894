' Converts one fixed-width raw record to and from the fields of TXGLI21, and exposes that
' conversion through IMasterfileRetriever. The private HPStruct lays the record out as
' fixed-length character slots. Its own FromString and AsString move text into and out of that
' layout through unmanaged memory. The public FromString first splits the text into raw slots,
' using sQDBIInt for the QDBI format or sHPInt for any other format. It then decodes each slot,
' with a helper chosen by field and format, into the dates, strings and numeric arrays of a new
' TXGLI21. On failure, each method shows a message box and then rethrows the failure as an
' ApplicationException that carries only the text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure TXGLI21
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Sequential layout of the raw record: fields sit in consecutive slots in declaration
        ''' order, so reordering, resizing or adding a field shifts every later field. With the
        ''' default Ansi character set each Char marshals as one byte. That gives 4+4+4+30+4+3 = 49
        ''' bytes of header, then 11 two-byte Over slots, 11 two-byte NotOver slots and 11
        ''' three-byte Cost slots, 126 bytes in all.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes the width of the slot; when the structure is marshalled out, the
            ''' managed array must have exactly this many elements or StructureToPtr throws.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Txgli21EffDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Txgli21AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Txgli21AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend Txgli21Comment() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Txgli21CutOff() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21SalPct() As Char
            ''' <summary>
            ''' Over_1 starts at byte offset 49, directly after the 49-byte header, and the eleven
            ''' Over slots run to offset 70.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_7() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_8() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_9() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_10() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21Over_11() As Char
            ''' <summary>
            ''' NotOver_1 to NotOver_11 follow directly after Over_11 and occupy offsets 71 to 92.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_7() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_8() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_9() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_10() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Txgli21NotOver_11() As Char
            ''' <summary>
            ''' The Cost slots begin at offset 93 and end the record at offset 125.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_7() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_8() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_9() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_10() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Txgli21Cost_11() As Char
            ''' <summary>
            ''' Serialises this layout back to text. The structure is marshalled into a freshly
            ''' allocated unmanaged block and copied into a managed byte array of the same size, and
            ''' each byte becomes one character, so the result has exactly SizeOf(Me) characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each Char array is written into its fixed slot as one ANSI byte per
                        ' character, in declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The Finally releases the block even when marshalling or copying throws,
                        ' so the unmanaged allocation does not outlive the call.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The text conversion runs after the block is freed and works only on the
                    ' managed copy.
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    ' Only the message and stack-trace text carry over into the new
                    ' ApplicationException. The original exception is not attached as an inner
                    ' exception, so callers cannot catch it by its own type.
                    MsgBox("Error in Internal AsString." & "  " _
                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                           & "message>" & e.Message.ToString() _
                           & "<stacktrace>" & e.StackTrace.ToString())
                    Throw (New System.ApplicationException("Error in Internal AsString." & "  " _
                                                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                                                           & "message>" & e.Message.ToString() _
                                                           & "<stacktrace>" & e.StackTrace.ToString()))
                End Try
            End Function
            ''' <summary>
            ''' Parses one raw record. The text is copied to unmanaged memory as ANSI bytes and read
            ''' back as a new HPStruct, and Me is used only for its size and type, so the instance
            ''' it is called on is left unchanged. For example, a 100-character str is padded to
            ''' 126, so the last slots read spaces. Text longer than the record is copied whole, but
            ''' only its first SizeOf(Me) bytes fill the layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXGLI21.HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text through the system ANSI code page.
                    ' PtrToStructure then reads a full record from that buffer, so a shorter str
                    ' is first padded with spaces to the record length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Each ByValArray slot receives exactly its SizeConst characters, taken in
                    ' order from the buffer.
                    Dim res As TXGLI21.HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), TXGLI21.HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = res
                Catch e As Exception
                    ' The public FromString wraps this call in its own handler, so a failure here
                    ' shows this box and then a second one from the outer handler before the
                    ' exception reaches the caller.
                    MsgBox("Error in Internal FromString." & "  " _
                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                           & "message>" & e.Message.ToString() _
                           & "<stacktrace>" & e.StackTrace.ToString())
                    Throw (New System.ApplicationException("Error in Internal FromString." & "  " _
                                                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                                                           & "message>" & e.Message.ToString() _
                                                           & "<stacktrace>" & e.StackTrace.ToString()))
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, which uses the current code page for
            ''' values above 127. This mirrors the ANSI conversion that FromString applies on the
            ''' way in, and the length of the result equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' objSize is taken from the layout of sHPInt, not from byteArray, and is used
                    ' only in the Nothing case.
                    Dim objSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of objSize spaces rather than an
                        ' empty string.
                        Return New String(Space(1), objSize)
                    End If
                    Dim s As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        s.Append(Chr(b))
                    Next
                    ByteArrayToString = s.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString." & "  " _
                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                           & "message>" & e.Message.ToString() _
                           & "<stacktrace>" & e.StackTrace.ToString())
                    Throw (New System.ApplicationException("Error in ByteArrayToString." & "  " _
                                                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                                                           & "message>" & e.Message.ToString() _
                                                           & "<stacktrace>" & e.StackTrace.ToString()))
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 through UnicodeEncoding, which gives two bytes per character.
            ''' This differs from the one-byte-per-character ANSI path used by FromString and
            ''' AsString, so the output does not match the record's byte layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray." & "  " _
                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                           & "message>" & e.Message.ToString() _
                           & "<stacktrace>" & e.StackTrace.ToString())
                    Throw (New System.ApplicationException("Error in StringToByteArray." & "  " _
                                                           & "Class>PERPAY and structure>TXGLI21." & "  " _
                                                           & "message>" & e.Message.ToString() _
                                                           & "<stacktrace>" & e.StackTrace.ToString()))
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Builds a new TXGLI21 from one raw record in the named format. The two branches read the
        ''' same slots but decode them with different helpers. The raw structure parsed along the
        ''' way is stored in sQDBIInt or sHPInt and stays there after the call, so those fields keep
        ''' the last record parsed on this instance.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXGLI21
            Try
                ' The result starts from New TXGLI21(Nothing). The Over, NotOver and Cost arrays
                ' are then written by index 0 to 10, so construction must leave each of them with
                ' at least 11 slots.
                Dim resultTXGLI21 As New TXGLI21(Nothing)
                ' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI branch;
                ' any other value, including an empty one, falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt's own FromString splits the record into raw slots, and its
                        ' result is written back so that the With block below reads the freshly
                        ' parsed copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            resultTXGLI21.Txgli21EffDate = HPUnsignedNumToVBDate(New String(.Txgli21EffDate))
                            resultTXGLI21.Txgli21AuditDate = HPUnsignedNumToVBDate(New String(.Txgli21AuditDate))
                            resultTXGLI21.Txgli21AuditId = HPStrToVBStr(New String(.Txgli21AuditId))
                            resultTXGLI21.Txgli21Comment = HPStrToVBStr(New String(.Txgli21Comment))
                            ' In this branch, CutOff and the Cost values are read with 2 as the
                            ' second argument and the Over and NotOver counts with 0. The results
                            ' are then forced to Double or Integer with CDbl or CInt, and CInt
                            ' rounds rather than truncates any fraction the helper returns.
                            resultTXGLI21.Txgli21CutOff = CDbl(QDBISignedNumToVar(New String(.Txgli21CutOff), 2))
                            ' SalPct is the only field here decoded with HPUnsignedNumToVar, while
                            ' CutOff beside it uses the signed QDBI helper.
                            resultTXGLI21.Txgli21SalPct = CDbl(HPUnsignedNumToVar(New String(.Txgli21SalPct), 2))
                            ' Slot Over_n lands at array index n-1, so Over_1 goes to
                            ' Txgli21Over(0) and Over_11 to Txgli21Over(10). The NotOver and Cost
                            ' blocks below follow the same shift.
                            resultTXGLI21.Txgli21Over(0) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_1), 0))
                            resultTXGLI21.Txgli21Over(1) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_2), 0))
                            resultTXGLI21.Txgli21Over(2) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_3), 0))
                            resultTXGLI21.Txgli21Over(3) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_4), 0))
                            resultTXGLI21.Txgli21Over(4) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_5), 0))
                            resultTXGLI21.Txgli21Over(5) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_6), 0))
                            resultTXGLI21.Txgli21Over(6) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_7), 0))
                            resultTXGLI21.Txgli21Over(7) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_8), 0))
                            resultTXGLI21.Txgli21Over(8) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_9), 0))
                            resultTXGLI21.Txgli21Over(9) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_10), 0))
                            resultTXGLI21.Txgli21Over(10) = CInt(QDBISignedNumToVar(New String(.Txgli21Over_11), 0))
                            resultTXGLI21.Txgli21NotOver(0) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_1), 0))
                            resultTXGLI21.Txgli21NotOver(1) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_2), 0))
                            resultTXGLI21.Txgli21NotOver(2) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_3), 0))
                            resultTXGLI21.Txgli21NotOver(3) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_4), 0))
                            resultTXGLI21.Txgli21NotOver(4) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_5), 0))
                            resultTXGLI21.Txgli21NotOver(5) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_6), 0))
                            resultTXGLI21.Txgli21NotOver(6) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_7), 0))
                            resultTXGLI21.Txgli21NotOver(7) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_8), 0))
                            resultTXGLI21.Txgli21NotOver(8) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_9), 0))
                            resultTXGLI21.Txgli21NotOver(9) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_10), 0))
                            resultTXGLI21.Txgli21NotOver(10) = CInt(QDBISignedNumToVar(New String(.Txgli21NotOver_11), 0))
                            resultTXGLI21.Txgli21Cost(0) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_1), 2))
                            resultTXGLI21.Txgli21Cost(1) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_2), 2))
                            resultTXGLI21.Txgli21Cost(2) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_3), 2))
                            resultTXGLI21.Txgli21Cost(3) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_4), 2))
                            resultTXGLI21.Txgli21Cost(4) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_5), 2))
                            resultTXGLI21.Txgli21Cost(5) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_6), 2))
                            resultTXGLI21.Txgli21Cost(6) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_7), 2))
                            resultTXGLI21.Txgli21Cost(7) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_8), 2))
                            resultTXGLI21.Txgli21Cost(8) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_9), 2))
                            resultTXGLI21.Txgli21Cost(9) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_10), 2))
                            resultTXGLI21.Txgli21Cost(10) = CDbl(QDBISignedNumToVar(New String(.Txgli21Cost_11), 2))
                        End With
                    ' Every format name other than QDBI is read through the HPStruct layout.
                    Case Else
                        ' sHPInt.FromString returns a fresh structure built from str, and
                        ' assigning it back replaces the previously held raw record.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ' Dates in this branch go through COMPToVBDate instead of the
                            ' HPUnsignedNumToVBDate used in the QDBI branch. AuditId and Comment
                            ' use HPStrToVBStr in both branches.
                            resultTXGLI21.Txgli21EffDate = COMPToVBDate(New String(.Txgli21EffDate))
                            resultTXGLI21.Txgli21AuditDate = COMPToVBDate(New String(.Txgli21AuditDate))
                            resultTXGLI21.Txgli21AuditId = HPStrToVBStr(New String(.Txgli21AuditId))
                            resultTXGLI21.Txgli21Comment = HPStrToVBStr(New String(.Txgli21Comment))
                            ' COMP3ToVar takes two extra arguments per field: 5 and 2 for the
                            ' 4-character CutOff, 2 and 2 for the 3-character SalPct and Cost
                            ' slots, and 3 and 0 for the 2-character Over and NotOver slots. Its
                            ' result is assigned directly, without the CDbl or CInt that the QDBI
                            ' branch applies.
                            resultTXGLI21.Txgli21CutOff = COMP3ToVar(New String(.Txgli21CutOff), 5, 2)
                            resultTXGLI21.Txgli21SalPct = COMP3ToVar(New String(.Txgli21SalPct), 2, 2)
                            ' Over_1 to Over_11 fill indexes 0 to 10 exactly as in the QDBI
                            ' branch, so both formats produce the same array positions.
                            resultTXGLI21.Txgli21Over(0) = COMP3ToVar(New String(.Txgli21Over_1), 3, 0)
                            resultTXGLI21.Txgli21Over(1) = COMP3ToVar(New String(.Txgli21Over_2), 3, 0)
                            resultTXGLI21.Txgli21Over(2) = COMP3ToVar(New String(.Txgli21Over_3), 3, 0)
                            resultTXGLI21.Txgli21Over(3) = COMP3ToVar(New String(.Txgli21Over_4), 3, 0)
                            resultTXGLI21.Txgli21Over(4) = COMP3ToVar(New String(.Txgli21Over_5), 3, 0)
                            resultTXGLI21.Txgli21Over(5) = COMP3ToVar(New String(.Txgli21Over_6), 3, 0)
                            resultTXGLI21.Txgli21Over(6) = COMP3ToVar(New String(.Txgli21Over_7), 3, 0)
                            resultTXGLI21.Txgli21Over(7) = COMP3ToVar(New String(.Txgli21Over_8), 3, 0)
                            resultTXGLI21.Txgli21Over(8) = COMP3ToVar(New String(.Txgli21Over_9), 3, 0)
                            resultTXGLI21.Txgli21Over(9) = COMP3ToVar(New String(.Txgli21Over_10), 3, 0)
                            resultTXGLI21.Txgli21Over(10) = COMP3ToVar(New String(.Txgli21Over_11), 3, 0)
                            resultTXGLI21.Txgli21NotOver(0) = COMP3ToVar(New String(.Txgli21NotOver_1), 3, 0)
                            resultTXGLI21.Txgli21NotOver(1) = COMP3ToVar(New String(.Txgli21NotOver_2), 3, 0)
                            resultTXGLI21.Txgli21NotOver(2) = COMP3ToVar(New String(.Txgli21NotOver_3), 3, 0)
                            resultTXGLI21.Txgli21NotOver(3) = COMP3ToVar(New String(.Txgli21NotOver_4), 3, 0)
                            resultTXGLI21.Txgli21NotOver(4) = COMP3ToVar(New String(.Txgli21NotOver_5), 3, 0)
                            resultTXGLI21.Txgli21NotOver(5) = COMP3ToVar(New String(.Txgli21NotOver_6), 3, 0)
                            resultTXGLI21.Txgli21NotOver(6) = COMP3ToVar(New String(.Txgli21NotOver_7), 3, 0)
                            resultTXGLI21.Txgli21NotOver(7) = COMP3ToVar(New String(.Txgli21NotOver_8), 3, 0)
                            resultTXGLI21.Txgli21NotOver(8) = COMP3ToVar(New String(.Txgli21NotOver_9), 3, 0)
                            resultTXGLI21.Txgli21NotOver(9) = COMP3ToVar(New String(.Txgli21NotOver_10), 3, 0)
                            resultTXGLI21.Txgli21NotOver(10) = COMP3ToVar(New String(.Txgli21NotOver_11), 3, 0)
                            resultTXGLI21.Txgli21Cost(0) = COMP3ToVar(New String(.Txgli21Cost_1), 2, 2)
                            resultTXGLI21.Txgli21Cost(1) = COMP3ToVar(New String(.Txgli21Cost_2), 2, 2)
                            resultTXGLI21.Txgli21Cost(2) = COMP3ToVar(New String(.Txgli21Cost_3), 2, 2)
                            resultTXGLI21.Txgli21Cost(3) = COMP3ToVar(New String(.Txgli21Cost_4), 2, 2)
                            resultTXGLI21.Txgli21Cost(4) = COMP3ToVar(New String(.Txgli21Cost_5), 2, 2)
                            resultTXGLI21.Txgli21Cost(5) = COMP3ToVar(New String(.Txgli21Cost_6), 2, 2)
                            resultTXGLI21.Txgli21Cost(6) = COMP3ToVar(New String(.Txgli21Cost_7), 2, 2)
                            resultTXGLI21.Txgli21Cost(7) = COMP3ToVar(New String(.Txgli21Cost_8), 2, 2)
                            resultTXGLI21.Txgli21Cost(8) = COMP3ToVar(New String(.Txgli21Cost_9), 2, 2)
                            resultTXGLI21.Txgli21Cost(9) = COMP3ToVar(New String(.Txgli21Cost_10), 2, 2)
                            resultTXGLI21.Txgli21Cost(10) = COMP3ToVar(New String(.Txgli21Cost_11), 2, 2)
                        End With
                End Select
                ' The new instance is returned only after every slot has decoded; if any helper
                ' throws, nothing is returned and the handler below runs.
                FromString = resultTXGLI21
            Catch e As Exception
                ' As in the nested methods, the user sees a box and the caller receives a new
                ' ApplicationException holding only the message and stack-trace text. A failure
                ' inside HPStruct.FromString has already shown its own box before this one.
                MsgBox("Error in Public FromString." & "  " _
                       & "Class>PERPAY and structure>TXGLI21." & "  " _
                       & "message>" & e.Message.ToString() _
                       & "<stacktrace>" & e.StackTrace.ToString())
                Throw (New System.ApplicationException("Error in Public FromString." & "  " _
                                                       & "Class>PERPAY and structure>TXGLI21." & "  " _
                                                       & "message>" & e.Message.ToString() _
                                                       & "<stacktrace>" & e.StackTrace.ToString()))
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text produced is always this instance's own, formatted
        ''' by AsString with the given format name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new TXGLI21 built from str, boxed as IMasterfileRetriever. This instance's
        ''' decoded members are not changed, but the parse overwrites its raw record field sQDBIInt
        ''' or sHPInt.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
