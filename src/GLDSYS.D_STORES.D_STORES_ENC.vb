' Converts store records between fixed-width text images and a structure of decoded fields, in two
' layouts: the MPE layout, which carries binary COMP and packed COMP-3 numbers, and the QDBI
' layout, which holds every value as display characters. To read a record, a caller passes the
' text and a format name to FromString or StringToObject. The text is padded, copied to unmanaged
' ANSI memory and marshalled into HPStruct or QDBIStruct, and each character-array field is then
' converted into a typed field of D_STORES. AsString on a layout structure goes the other way,
' from structure to bytes to one character per byte. The shared default instances sHPInt and
' sQDBIInt give record sizes and act as receivers for the layout FromString calls, and GetSize
' reports the record width for a format name.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

#Region "Masterfile Declarations"

    Partial Public Structure D_STORES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Common Private Constants and variables"

#Region "From String with MPE image layout"
        ''' <summary>
        ''' MPE record image of 178 bytes. Every field is a Char array of fixed length, so the
        ''' marshaller writes each array inline at one byte per character. Its byte image is
        ''' therefore exactly the record text.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Fields are laid end to end in declaration order, so a field's byte position is the
            ''' sum of the widths before it. For example, Desc starts at 2+6+4+2+6+4+2+2+4+6+2 = 40.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char '' "STRING offset 0 PIC X(2) 0 NVR"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char ' "STRING offset 2 PIC X(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Zero() As Char ' "STRING offset 8 PIC X(4) 0 NVR"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist1() As Char ' "STRING offset 12 PIC X(2) 0 NVR"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend No1() As Char ' "STRING offset 14 PIC X(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char ' "STRING offset 20 PIC X(4) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char ' "STRING offset 24 PIC X(2) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char ' "STRING offset 26 PIC X(2) 0 NO"
            ''' <summary>
            ''' A COMP field of 4 bytes holds a binary number of up to eight digits. The four
            ''' characters here are raw bytes, not digits, and COMPToVBDate decodes them.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char ' "STRING offset 28 PIC 9(08) COMP 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char ' "STRING offset 32 PIC X(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DescFlag() As Char ' "STRING offset 38 PIC X(2) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Friend Desc() As Char ' "STRING offset 40 PIC X(22) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Fund() As Char ' "STRING offset 62 PIC X(8) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Flag() As Char ' "STRING offset 70 PIC X(2) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Quantity() As Char ' "STRING offset 72 PIC X(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char ' "STRING offset 78 PIC X(40) 0 NO"
            ''' <summary>
            ''' Packed COMP-3 in 8 bytes gives 16 nibbles: 15 digits and a sign nibble. That is why
            ''' FromString asks COMP3ToVar for 13 integer digits and 2 decimal digits.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char ' "STRING offset 80 PIC S9(13)V99 COMP-3 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount1() As Char ' "STRING offset 80 PIC S9(13)V99 COMP-3 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Version() As Char ' "STRING offset 87 PIC X(01) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DelFlag() As Char ' "STRING offset 128 PIC X(01) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Rfu() As Char ' "STRING offset 129 PIC X(30) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char ' "STRING offset 159 PIC 9(08) COMP 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char ' "STRING offset 163 PIC X(4) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char ' "STRING offset 167 PIC 9(08) COMP 0 NO"

            ''' <summary>
            ''' Produces the record text by marshalling this structure into a block of unmanaged
            ''' memory the size of the record, copying that block into a managed byte array and
            ''' turning each byte into one character. The result always has SizeOf(Me) characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteString(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, IntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(IntPtr, ByteString, 0, length)
                        ' Freed after Copy has moved the bytes into the managed array, or when
                        ' StructureToPtr or Copy throws.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(IntPtr)
                    End Try
                    ' ByteString is never Nothing here, so ByteArrayToString takes its per-byte
                    ' path and returns 178 characters for an MPE record.
                    AsString = ByteArrayToString(ByteString)
                Catch ex As Exception
                    ' Each failure in these structures both shows a message box and throws an
                    ' ApplicationException whose text holds the original message and stack trace.
                    ' Callers therefore catch ApplicationException, not the original exception
                    ' type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads this layout from str and returns a new HPStruct. Me serves only for its size
            ''' and type and is not changed, which is why the method can be called on the shared
            ''' sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight only lengthens, so a str longer than the record is passed whole and
                    ' only its first SizeOf(Me) bytes are read. A Nothing str is passed on
                    ' unpadded.
                    Dim IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' PtrToStructure copies a full SizeOf(Me) bytes, 178 here, from the ANSI copy
                    ' of str. So a shorter str is first padded with spaces to one whole record, with one
                    ' character per byte, as AsString produces. Binary COMP and COMP-3 bytes
                    ' travel inside the string as characters.
                    Dim tmp = System.Runtime.InteropServices.Marshal.PtrToStructure(IntPtr, (Me).GetType())
                    ' When PtrToStructure gives Nothing, a default HPStruct is returned instead,
                    ' and all its Char arrays are Nothing.
                    Dim ret = If(tmp Is Nothing, CType((New HPStruct()), HPStruct), CType(tmp, HPStruct))
                    ' Freed only after PtrToStructure has copied the bytes into the managed
                    ' structure, which owns no pointer into this block.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(IntPtr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds the text form of a record image. A Nothing array gives a record-sized string
            ''' of spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim length As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string, so this repeats a single space. The
                        ' length comes from sHPInt, which gives 178 spaces.
                        Return New String(Space(1), length)
                    Else
                        Dim sb As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr turns each byte into exactly one character, so string length
                            ' equals byte count. FromString relies on this when it pads to a byte
                            ' length.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16, two bytes per character. A 178-character record would
            ''' therefore yield 356 bytes, not the one byte per character that AsString uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

#Region "From String with QDBI image layout"
        ''' <summary>
        ''' QDBI record image of 227 bytes. Every value is display text, so numbers take more room
        ''' than in the MPE layout. DateStamp uses 8 digits instead of 4 binary bytes, and Amount
        ''' uses 16 characters instead of 8 packed bytes.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char '' "STRING offset 0 PIC X(3) 0 NVR"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char ' "STRING offset 3 PIC 9(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char ' "STRING offset 9 PIC 9(4) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char ' "STRING offset 13 PIC 99 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char ' "STRING offset 17 PIC 9(8) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char ' "STRING offset 25 PIC 9(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DescFlag() As Char ' "STRING offset 31 PIC X(2) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend Desc() As Char ' "STRING offset 33 PIC X(40) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Fund() As Char ' "STRING offset 73 PIC X(8) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Flag() As Char ' "STRING offset 81 PIC X(2) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Quantity() As Char ' "STRING offset 83 PIC 9(6) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char ' "STRING offset 89 PIC X(50) 0 NO"
            ''' <summary>
            ''' Signed display amount with two implied decimal places, which FromString passes as 2
            ''' to QDBISignedNumToVar. Leaving the sign aside, trailing digits 12345 stand for
            ''' 123.45.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char ' "STRING offset 139 PIC S9(14)V99 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount1() As Char ' "STRING offset 139 PIC S9(14)V99 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Version() As Char ' "STRING offset 155 PIC X(01) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DelFlag() As Char ' "STRING offset 156 PIC X(01) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Rfu() As Char ' "STRING offset 157 PIC X(30) 0 NO"
            ''' <summary>
            ''' The audit date and time are 8 digit characters each. In the MPE layout they are
            ''' 4-byte COMP, so different decoders are used for each format.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char ' "STRING offset 187 PIC 9(08) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char ' "STRING offset 195 PIC X(08) 0 NO"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char ' "STRING offset 203 PIC 9(08) 0 NO"

            ''' <summary>
            ''' Same marshalling path as the MPE AsString, with every result 227 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteString(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, IntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(IntPtr, ByteString, 0, length)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(IntPtr)
                    End Try
                    AsString = ByteArrayToString(ByteString)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same rules as the MPE FromString: a longer str is read only up to 227 bytes, a
            ''' Nothing str is not padded, and a default QDBIStruct stands in when PtrToStructure
            ''' gives Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' Reads SizeOf(Me), 227 bytes, so a shorter str is first padded with spaces to a
                    ' full QDBI record of one character per byte.
                    Dim tmp = System.Runtime.InteropServices.Marshal.PtrToStructure(IntPtr, (Me).GetType())
                    Dim ret = If(tmp Is Nothing, CType((New QDBIStruct()), QDBIStruct), CType(tmp, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(IntPtr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Sized from sQDBIInt, so a Nothing array gives 227 spaces here.
                    Dim length As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), length)
                    Else
                        Dim sb As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

        ''' <summary>
        ''' Decodes one record text into a new D_STORES. The format name is trimmed and upper-cased,
        ''' "QDBI" picks the QDBI layout, and any other value, including an empty one, uses the MPE
        ''' layout. Each character-array field becomes a String and is then passed through the
        ''' conversion helper that fits its encoding.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_STORES
            Try
                ' Fields a branch does not assign keep the values this constructor call leaves in
                ' them.
                Dim retval As New D_STORES(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Dim QDBIret As QDBIStruct = sQDBIInt.FromString(str)
                        ' The 3-character QDBI RefDist is passed to DeflateString with width 2,
                        ' fill "0" and True. The same source also fills Dist below.
                        retval.RefDist = DeflateString(New String(QDBIret.RefDist), 2, "0", True)
                        retval.No = HPStrToVBStr(New String(QDBIret.No))
                        ' The QDBI record has no second number, so No1 is filled from the same No
                        ' characters.
                        retval.No1 = HPStrToVBStr(New String(QDBIret.No))
                        retval.LineNo = HPStrToVBStr(New String(QDBIret.LineNo))
                        ' The QDBI record has no Dist field, so Dist takes the same RefDist
                        ' source. Zero and RefDist1 are not assigned on this branch at all.
                        retval.Dist = DeflateString(New String(QDBIret.RefDist), 2, "0", True)
                        ' The QDBI year field is 4 characters wide, and QDBIYearToVBStr receives
                        ' it with "XX".
                        retval.YrNo = QDBIYearToVBStr(New String(QDBIret.YrNo), "XX")
                        ' QDBI dates are 8 display digits, so HPUnsignedNumToVBDate is used here.
                        ' The MPE branch uses COMPToVBDate for its binary dates.
                        retval.DateStamp = HPUnsignedNumToVBDate(New String(QDBIret.DateStamp))
                        retval.SkNo = HPStrToVBStr(New String(QDBIret.SkNo))
                        retval.DescFlag = HPStrToVBStr(New String(QDBIret.DescFlag))
                        retval.Desc = HPStrToVBStr(New String(QDBIret.Desc))
                        retval.Fund = HPStrToVBStr(New String(QDBIret.Fund))
                        retval.Flag = HPStrToVBStr(New String(QDBIret.Flag))
                        retval.Quantity = HPStrToVBStr(New String(QDBIret.Quantity))
                        retval.Acctclass = HPStrToVBStr(New String(QDBIret.Acctclass))
                        ' The display amount is decoded with 2 decimal places and then widened to
                        ' Double.
                        retval.Amount = Convert.ToDouble(QDBISignedNumToVar(New String(QDBIret.Amount), 2))
                        retval.Amount1 = Convert.ToDouble(QDBISignedNumToVar(New String(QDBIret.Amount1), 2))
                        retval.Version = HPStrToVBStr(New String(QDBIret.Version))
                        retval.DelFlag = HPStrToVBStr(New String(QDBIret.DelFlag))
                        retval.Rfu = HPStrToVBStr(New String(QDBIret.Rfu))
                        retval.AuditDate = HPUnsignedNumToVBDate(New String(QDBIret.AuditDate))
                        retval.AuditId = HPStrToVBStr(New String(QDBIret.AuditId))
                        ' Eight digits with zero decimals. The largest value, 99999999, is well
                        ' inside the Integer range, so CInt can take any all-digit field.
                        retval.AuditTime = CInt(HPUnsignedNumToVar(New String(QDBIret.AuditTime), 0))

                    Case Else
                        ' Every field of the MPE layout has a counterpart in D_STORES, so each is
                        ' read from its own position.
                        Dim HPret As HPStruct = sHPInt.FromString(str)
                        retval.RefDist = HPStrToVBStr(New String(HPret.RefDist))
                        retval.No = HPStrToVBStr(New String(HPret.No))
                        retval.Zero = HPStrToVBStr(New String(HPret.Zero))
                        retval.RefDist1 = HPStrToVBStr(New String(HPret.RefDist1))
                        retval.No1 = HPStrToVBStr(New String(HPret.No1))
                        retval.LineNo = HPStrToVBStr(New String(HPret.LineNo))
                        retval.Dist = HPStrToVBStr(New String(HPret.Dist))
                        retval.YrNo = HPStrToVBStr(New String(HPret.YrNo))
                        ' The 4 binary bytes of a COMP date are decoded by COMPToVBDate, not read
                        ' as digits.
                        retval.DateStamp = COMPToVBDate(New String(HPret.DateStamp))
                        retval.SkNo = HPStrToVBStr(New String(HPret.SkNo))
                        retval.DescFlag = HPStrToVBStr(New String(HPret.DescFlag))
                        retval.Desc = HPStrToVBStr(New String(HPret.Desc))
                        retval.Fund = HPStrToVBStr(New String(HPret.Fund))
                        retval.Flag = HPStrToVBStr(New String(HPret.Flag))
                        retval.Quantity = HPStrToVBStr(New String(HPret.Quantity))
                        retval.Acctclass = HPStrToVBStr(New String(HPret.Acctclass))
                        ' The 8 packed bytes are decoded with 13 integer and 2 decimal digits, the
                        ' full 15 digits that the 16 nibbles hold besides the sign.
                        retval.Amount = CDbl(COMP3ToVar(New String(HPret.Amount), 13, 2))
                        retval.Amount1 = CDbl(COMP3ToVar(New String(HPret.Amount1), 13, 2))
                        retval.Version = HPStrToVBStr(New String(HPret.Version))
                        retval.DelFlag = HPStrToVBStr(New String(HPret.DelFlag))
                        retval.Rfu = HPStrToVBStr(New String(HPret.Rfu))
                        retval.AuditDate = COMPToVBDate(New String(HPret.AuditDate))
                        retval.AuditId = HPStrToVBStr(New String(HPret.AuditId))
                        ' A 4-byte COMP value decoded with zero decimals. Its eight-digit range
                        ' fits in Integer, so CInt takes it as is.
                        retval.AuditTime = CInt(COMPToVar(New String(HPret.AuditTime), 0))

                End Select
                ' D_STORES is a structure, so the caller gets its own copy. This instance is not
                ' changed by the call.
                Return retval
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_STORES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The text comes from this instance's own AsString for the given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly decoded record boxed as the interface, so the instance the call is
        ''' made on stays as it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

    Partial Public Structure D_STORES_ENC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are given values only by the constructor below. A structure created
        ''' without it has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Decoded values, one per layout field: text fields as Strings, dates as Date, amounts as
        ''' Double and the audit time as Integer. The trailing notes give each field's record
        ''' format.
        ''' </summary>
        Public RefDist As String '' "STRING offset 0 PIC X(2) 0 NVR"
        Public No As String ' "STRING offset 2 PIC X(6) 0 NO"
        Public Zero As String ' "STRING offset 8 PIC X(4) 0 NVR"
        Public RefDist1 As String ' "STRING offset 12 PIC X(2) 0 NVR"
        Public No1 As String ' "STRING offset 14 PIC X(6) 0 NO"
        Public LineNo As String ' "STRING offset 20 PIC X(4) 0 NO"
        Public Dist As String ' "STRING offset 24 PIC X(2) 0 NO"
        Public YrNo As String ' "STRING offset 26 PIC X(2) 0 NO"
        ''' <summary>
        ''' Held as a Date, decoded from the 4-byte COMP value in an MPE record or from the 8-digit
        ''' text in a QDBI record.
        ''' </summary>
        Public DateStamp As Date ' "STRING offset 28 PIC 9(08) COMP 0 NO"
        Public SkNo As String ' "STRING offset 32 PIC X(6) 0 NO"
        Public DescFlag As String ' "STRING offset 38 PIC X(2) 0 NO"
        Public Desc As String ' "STRING offset 40 PIC X(22) 0 NO"
        Public Fund As String ' "STRING offset 62 PIC X(8) 0 NO"
        Public Flag As String ' "STRING offset 70 PIC X(2) 0 NO"
        Public Quantity As String ' "STRING offset 72 PIC X(6) 0 NO"
        Public Acctclass As String ' "STRING offset 78 PIC X(40) 0 NO"
        ''' <summary>
        ''' Held as a Double after decoding from COMP-3 or signed display, with two decimal places
        ''' in both record formats.
        ''' </summary>
        Public Amount As Double ' "STRING offset 80 PIC S9(13)V99 COMP-3 0 NO"
        Public Amount1 As Double ' "STRING offset 80 PIC S9(13)V99 COMP-3 0 NO"
        Public Version As String ' "STRING offset 87 PIC X(01) 0 NO"
        Public DelFlag As String ' "STRING offset 128 PIC X(01) 0 NO"
        Public Rfu As String ' "STRING offset 129 PIC X(30) 0 NO"
        Public AuditDate As Date ' "STRING offset 159 PIC 9(08) COMP 0 NO"
        Public AuditId As String ' "STRING offset 163 PIC X(4) 0 NO"
        Public AuditTime As Integer ' "STRING offset 167 PIC 9(08) COMP 0 NO"

#Region "Common Private Constants and variables"

        ''' <summary>
        ''' Default layout instances shared by every D_STORES_ENC. They supply Marshal.SizeOf and
        ''' serve as receivers for the layout FromString methods, which do not change them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this one
        ''' takes an argument it never reads. Only this path creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in FromString, the name is trimmed and upper-cased first, so "qdbi" or
        ''' " QDBI" returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The sum of the QDBI field widths, 227 bytes.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_STORES_ENC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_STORES_ENC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any name other than QDBI, including an empty one, gets the MPE width of 178
                    ' bytes.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_STORES_ENC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_STORES_ENC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

    End Structure

#End Region

End Class
