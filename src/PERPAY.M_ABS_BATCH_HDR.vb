Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_ABS_BATCH_HDR
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes a field's width in the HP record. The public AsString fills
            ''' every field of the HP layout with text padded to that same width: 2 for DiNo, 8 for
            ''' Batch and 2 for RfuFlag2. The QDBI layout writes DiNo three wide instead.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Batch() As Char
            ''' <summary>
            ''' Holds the VarToCOMP3(TotalHours, 5, 2) output in four characters, and is read back
            ''' by COMP3ToVar with the same 5 and 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TotalHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend InUse() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RfuFlag2() As Char
            ''' <summary>
            ''' The four audit ids are four wide here but eight wide in the QDBI layout. Text
            ''' written for one layout therefore cannot be parsed with the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ChangeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CloseAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PostAuditId() As Char
            ''' <summary>
            ''' The four audit dates take VBDateToCOMP output, and COMPToVBDate converts them back
            ''' on read.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ChangeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CloseAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PostAuditDate() As Char
            ''' <summary>
            ''' The four audit times take VarToCOMP(value, 8, 0) output, and COMPToVar(text, 0)
            ''' reads them back before CInt narrows them to Integer.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ChangeAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CloseAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PostAuditTime() As Char

            ''' <summary>
            ''' Marshals this buffer to unmanaged memory, copies it back as raw bytes and turns
            ''' those bytes into record text through ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Dim Struct_bytes() As Byte
                Dim bytearray_size As Integer
                Dim ptr As IntPtr
                Try
                    ' The record width comes from the SizeConst attributes, not from the current
                    ' lengths of the arrays.
                    bytearray_size = Marshal.SizeOf(Me)
                    ' ReDim takes an upper bound, so for a marshalled size of n this gives exactly
                    ' n elements, the count that Marshal.Copy then reads.
                    ReDim Struct_bytes(Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block is the same size as the byte array, so the copy below
                    ' neither overruns nor leaves bytes unset.
                    ptr = Marshal.AllocHGlobal(bytearray_size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied out before the Finally block releases the block, so
                        ' the managed array stays valid after the free.
                        Marshal.Copy(ptr, Struct_bytes, 0, bytearray_size)
                    Finally
                        ' Runs whether or not StructureToPtr or Copy fails, so the block is
                        ' released on both paths.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Conversion happens only after the unmanaged block is gone, from the managed
                    ' copy alone.
                    AsString = ByteArrayToString(Struct_bytes)
                Catch Ex As Exception
                    ' Both the message box and the exception text name the internal AsString. That
                    ' lets a caller tell a marshalling failure apart from a conversion failure in
                    ' the public AsString.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    ' The new ApplicationException carries only the text of the original message
                    ' and stack trace. The modal MsgBox is shown before the throw.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function   'AsString

            ''' <summary>
            ''' Builds a new HPStruct from text. The value it is called on is used only for its type
            ''' and size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' The pointer is freed only after PtrToStructure has copied the bytes into managed
                ' fields.
                Dim ptr As IntPtr
                Dim HPtemp As HPStruct
                Try
                    Dim bytearray_size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy of str, so a
                    ' shorter str is first padded with spaces to one full record. Each character
                    ' becomes one byte in the system ANSI code page.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bytearray_size)))
                    ' PtrToStructure builds fresh arrays of SizeConst length for each field from
                    ' the unmanaged bytes. HPtemp therefore shares nothing with Me or with str.
                    HPtemp = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The parsed structure is returned by value. Callers must assign it, as the
                    ' public FromString does with sHPInt and sQDBIInt, for the parse to have any
                    ' effect.
                    FromString = HPtemp
                Catch ex As Exception
                    ' A message box is shown and the ApplicationException is raised, so callers
                    ' never get a partly filled structure back.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function  'FromString
        End Structure

        ''' <summary>
        ''' Builds the fixed-width text for this record in the QDBI or HP layout. It first fills the
        ''' shared buffer for that layout, then marshals it to text.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' StringType is the only thing that picks the branch. Both branches fill a layout
            ' buffer and return its marshalled text.
            Dim StringType As String

            StringType = Trim(UCase(DataFormatString))

            ' The format name is trimmed and upper-cased, so " qdbi" selects QDBI. Any other
            ' value, including an empty one, falls through to the HP layout.
            If StringType = "QDBI" Then
                Try
                    ' The With block writes straight into the layout buffer field, so this call
                    ' leaves sQDBIInt holding this record's values.
                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' QDBI writes DiNo three wide through InflateString, and FromString
                            ' deflates it back to two characters.
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            ' A missing string field is written as blanks of the field width
                            ' instead of raising an error.
                            .DiNo = InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        ' PadRight never shortens text, so it only ensures at least one character.
                        ' The width 8 passed to VBStrToHPStr is what sets the Batch width here.
                        ' The HP branch instead pads Batch to 8 before the call.
                        If Batch IsNot Nothing Then
                            .Batch = VBStrToHPStr(Batch.PadRight(1), 8).ToCharArray
                        Else
                            .Batch = VBStrToHPStr(Space(1), 8).ToCharArray
                        End If
                        ' TotalHours goes through VarToQDBISignedNum here and VarToCOMP3 in the HP
                        ' branch, both given 5 and 2. The read side passes 2 again, so the write
                        ' and read calls must change together.
                        .TotalHours = VarToQDBISignedNum(TotalHours, 5, 2).ToCharArray
                        If Status IsNot Nothing Then
                            ' For Status "AB", PadRight(1) leaves "AB" unchanged. The width 1
                            ' given to VBStrToHPStr is the only limit applied on this line.
                            .Status = VBStrToHPStr(Status.PadRight(1), 1).ToCharArray
                        Else
                            .Status = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If InUse IsNot Nothing Then
                            .InUse = VBStrToHPStr(InUse.PadRight(1), 1).ToCharArray
                        Else
                            .InUse = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' RfuFlag2, Status and InUse have the same widths (2, 1 and 1) in both
                        ' layouts. Only DiNo, Batch padding, TotalHours, the audit ids, dates and
                        ' times differ between branches.
                        If RfuFlag2 IsNot Nothing Then
                            .RfuFlag2 = VBStrToHPStr(RfuFlag2.PadRight(2), 2).ToCharArray
                        Else
                            .RfuFlag2 = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' QDBI audit ids are 8 wide, against 4 in the HP layout.
                        If AddAuditId IsNot Nothing Then
                            .AddAuditId = VBStrToHPStr(AddAuditId.PadRight(8), 8).ToCharArray
                        Else
                            .AddAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If ChangeAuditId IsNot Nothing Then
                            .ChangeAuditId = VBStrToHPStr(ChangeAuditId.PadRight(8), 8).ToCharArray
                        Else
                            .ChangeAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If CloseAuditId IsNot Nothing Then
                            .CloseAuditId = VBStrToHPStr(CloseAuditId.PadRight(8), 8).ToCharArray
                        Else
                            .CloseAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If PostAuditId IsNot Nothing Then
                            .PostAuditId = VBStrToHPStr(PostAuditId.PadRight(8), 8).ToCharArray
                        Else
                            .PostAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' QDBI dates go through VBDateToHPUnsignedNum with no width argument.
                        ' FromString reads them back with HPUnsignedNumToVBDate, so these two
                        ' calls must be changed as a pair.
                        .AddAuditDate = VBDateToHPUnsignedNum(AddAuditDate).ToCharArray
                        .ChangeAuditDate = VBDateToHPUnsignedNum(ChangeAuditDate).ToCharArray
                        .CloseAuditDate = VBDateToHPUnsignedNum(CloseAuditDate).ToCharArray
                        .PostAuditDate = VBDateToHPUnsignedNum(PostAuditDate).ToCharArray
                        ' Audit times are written as 8-digit unsigned numbers with no decimals.
                        ' The read side uses HPUnsignedNumToVar with 0 decimals to match.
                        .AddAuditTime = VarToHPUnsignedNum(AddAuditTime, 8, 0).ToCharArray
                        .ChangeAuditTime = VarToHPUnsignedNum(ChangeAuditTime, 8, 0).ToCharArray
                        .CloseAuditTime = VarToHPUnsignedNum(CloseAuditTime, 8, 0).ToCharArray
                        .PostAuditTime = VarToHPUnsignedNum(PostAuditTime, 8, 0).ToCharArray

                    End With
                    ' A failure inside the internal AsString is already shown there and then
                    ' caught again below. The user then sees a second message, and the text is
                    ' wrapped twice.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    ' This handler catches failures from any of the field conversions above as
                    ' well as from the internal AsString.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch writes into sHPInt. After this call, that buffer holds this
                    ' record's values in HP form.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            ' DiNo is written two wide here with no inflation, and FromString
                            ' reads it back with HPStrToVBStr alone, not DeflateString.
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Batch IsNot Nothing Then
                            .Batch = VBStrToHPStr(Batch.PadRight(8), 8).ToCharArray
                        Else
                            .Batch = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' Packed-decimal form with 5 digits and 2 decimals. COMP3ToVar on the read
                        ' side is given the same 5 and 2.
                        .TotalHours = VarToCOMP3(TotalHours, 5, 2).ToCharArray
                        If Status IsNot Nothing Then
                            .Status = VBStrToHPStr(Status.PadRight(1), 1).ToCharArray
                        Else
                            .Status = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If InUse IsNot Nothing Then
                            .InUse = VBStrToHPStr(InUse.PadRight(1), 1).ToCharArray
                        Else
                            .InUse = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If RfuFlag2 IsNot Nothing Then
                            .RfuFlag2 = VBStrToHPStr(RfuFlag2.PadRight(2), 2).ToCharArray
                        Else
                            .RfuFlag2 = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AddAuditId IsNot Nothing Then
                            .AddAuditId = VBStrToHPStr(AddAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .AddAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If ChangeAuditId IsNot Nothing Then
                            .ChangeAuditId = VBStrToHPStr(ChangeAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .ChangeAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If CloseAuditId IsNot Nothing Then
                            .CloseAuditId = VBStrToHPStr(CloseAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .CloseAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If PostAuditId IsNot Nothing Then
                            .PostAuditId = VBStrToHPStr(PostAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .PostAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' The HP dates use VBDateToCOMP, and COMPToVBDate reads them back.
                        .AddAuditDate = VBDateToCOMP(AddAuditDate).ToCharArray
                        .ChangeAuditDate = VBDateToCOMP(ChangeAuditDate).ToCharArray
                        .CloseAuditDate = VBDateToCOMP(CloseAuditDate).ToCharArray
                        .PostAuditDate = VBDateToCOMP(PostAuditDate).ToCharArray
                        ' Times are converted with 8 digits and 0 decimals into the four-character
                        ' HPStruct fields.
                        .AddAuditTime = VarToCOMP(AddAuditTime, 8, 0).ToCharArray
                        .ChangeAuditTime = VarToCOMP(ChangeAuditTime, 8, 0).ToCharArray
                        .CloseAuditTime = VarToCOMP(CloseAuditTime, 8, 0).ToCharArray
                        .PostAuditTime = VarToCOMP(PostAuditTime, 8, 0).ToCharArray
                    End With
                    ' The internal AsString reads every field set above. Any field left Nothing
                    ' here would reach the marshaller without its fixed-width text.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    ' Has the same message text as the QDBI branch, so the text alone does not
                    ' show which layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses one fixed-width record in the named layout and returns it as a new
        ''' M_ABS_BATCH_HDR.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABS_BATCH_HDR
            ' Both branches convert each raw field into the matching Result field. Fields read as
            ' text go through HPStrToVBStr, DeflateString or the numeric and date decoders.
            Dim StringType As String
            Try
                ' Every field of Result is overwritten below from the parsed record.
                Dim Result As New M_ABS_BATCH_HDR(Nothing)
                ' Uses the same Trim and UCase rule as AsString. For example, "qdbi " selects QDBI
                ' and "" selects HP, so text written by AsString with one name must be read back
                ' with a name that picks the same branch.
                StringType = Trim(UCase(DataFormatString))
                If StringType = "QDBI" Then
                    ' The instance call only supplies the layout type. The parsed copy replaces
                    ' the shared buffer, and its fields are then converted one by one.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With Result
                        ' Turns the three-character QDBI DiNo written by AsString back into two
                        ' characters.
                        .DiNo = DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        .Batch = HPStrToVBStr(CStr(sQDBIInt.Batch))
                        ' The decoded value comes back as an Object and is narrowed by CDbl under
                        ' Option Strict Off. Text that does not decode to a number fails here and
                        ' is caught below.
                        .TotalHours = CDbl(QDBISignedNumToVar(CStr(sQDBIInt.TotalHours), 2))
                        .Status = HPStrToVBStr(CStr(sQDBIInt.Status))
                        .InUse = HPStrToVBStr(CStr(sQDBIInt.InUse))
                        .RfuFlag2 = HPStrToVBStr(CStr(sQDBIInt.RfuFlag2))
                        .AddAuditId = HPStrToVBStr(CStr(sQDBIInt.AddAuditId))
                        .ChangeAuditId = HPStrToVBStr(CStr(sQDBIInt.ChangeAuditId))
                        .CloseAuditId = HPStrToVBStr(CStr(sQDBIInt.CloseAuditId))
                        .PostAuditId = HPStrToVBStr(CStr(sQDBIInt.PostAuditId))
                        ' Each date decoder is the read-side partner of VBDateToHPUnsignedNum in
                        ' the QDBI branch of AsString.
                        .AddAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.AddAuditDate))
                        .ChangeAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.ChangeAuditDate))
                        .CloseAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.CloseAuditDate))
                        .PostAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.PostAuditDate))
                        ' CInt raises OverflowException when the decoded value is outside Integer
                        ' range, and that lands in the catch below.
                        .AddAuditTime = CInt(HPUnsignedNumToVar(CStr(sQDBIInt.AddAuditTime), 0))
                        .ChangeAuditTime = CInt(HPUnsignedNumToVar(CStr(sQDBIInt.ChangeAuditTime), 0))
                        .CloseAuditTime = CInt(HPUnsignedNumToVar(CStr(sQDBIInt.CloseAuditTime), 0))
                        .PostAuditTime = CInt(HPUnsignedNumToVar(CStr(sQDBIInt.PostAuditTime), 0))
                    End With
                Else
                    ' Like the QDBI branch, this replaces the shared HP buffer with the parsed
                    ' copy before reading its fields.
                    sHPInt = sHPInt.FromString(str)
                    With Result
                        ' DiNo is already two characters in this layout, so no deflation is
                        ' applied.
                        .DiNo = HPStrToVBStr(CStr(sHPInt.DiNo))
                        .Batch = HPStrToVBStr(CStr(sHPInt.Batch))
                        ' Unlike the QDBI read, which passes only the decimal count 2, the packed
                        ' decoder is given both the digit count 5 and the decimal count 2.
                        .TotalHours = CDbl(COMP3ToVar(CStr(sHPInt.TotalHours), 5, 2))
                        .Status = HPStrToVBStr(CStr(sHPInt.Status))
                        .InUse = HPStrToVBStr(CStr(sHPInt.InUse))
                        .RfuFlag2 = HPStrToVBStr(CStr(sHPInt.RfuFlag2))
                        .AddAuditId = HPStrToVBStr(CStr(sHPInt.AddAuditId))
                        .ChangeAuditId = HPStrToVBStr(CStr(sHPInt.ChangeAuditId))
                        .CloseAuditId = HPStrToVBStr(CStr(sHPInt.CloseAuditId))
                        .PostAuditId = HPStrToVBStr(CStr(sHPInt.PostAuditId))
                        ' COMPToVBDate is the read-side partner of VBDateToCOMP in the HP branch
                        ' of AsString.
                        .AddAuditDate = COMPToVBDate(CStr(sHPInt.AddAuditDate))
                        .ChangeAuditDate = COMPToVBDate(CStr(sHPInt.ChangeAuditDate))
                        .CloseAuditDate = COMPToVBDate(CStr(sHPInt.CloseAuditDate))
                        .PostAuditDate = COMPToVBDate(CStr(sHPInt.PostAuditDate))
                        ' As in the QDBI branch, CInt raises OverflowException for a decoded time
                        ' outside Integer range, and the catch below reports it.
                        .AddAuditTime = CInt(COMPToVar(CStr(sHPInt.AddAuditTime), 0))
                        .ChangeAuditTime = CInt(COMPToVar(CStr(sHPInt.ChangeAuditTime), 0))
                        .CloseAuditTime = CInt(COMPToVar(CStr(sHPInt.CloseAuditTime), 0))
                        .PostAuditTime = CInt(COMPToVar(CStr(sHPInt.PostAuditTime), 0))
                    End With
                End If
                ' Result is returned only when every field converted without error. Any failure
                ' skips this line and raises an ApplicationException instead.
                Return Result
            Catch ex As Exception
                ' Wraps errors from the internal FromString a second time, so the user can see two
                ' message boxes for one bad record.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this record in the format named by DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Delegates to AsString(DataFormatString), so layout selection, shared-buffer updates
            ' and error handling are the same as for a direct call.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new, boxed record. The fields of the instance this is called on are not
        ''' changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' FromString also replaces sQDBIInt or sHPInt, so this call changes the shared layout
            ' buffer even though this instance's own fields stay the same.
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
