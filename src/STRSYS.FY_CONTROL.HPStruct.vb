' Converts FY_CONTROL records between fixed-width text and the structure's typed fields, in one of
' two layouts chosen by a format string. The nested HPStruct maps the text byte for byte onto
' fixed-length character fields through sequential ANSI marshalling. Its FromString pads the input
' and lays it over the structure, and its AsString marshals the structure back out as one
' character per byte. The public FromString parses through sQDBIInt for QDBI and through sHPInt
' otherwise, then runs each raw field through a converter into the outer fields, including the
' twelve-entry TransType, TrStartDate and TrEndDate arrays. ObjectToString and StringToObject
' expose the same pair through IMasterfileRetriever, and every method shows a message box before
' rethrowing as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSNETBASEDDL
Imports LorroZo.TELTANORNetBase.QSSNETSHARED

Partial Public Class STRSYS
    Partial Public Structure FY_CONTROL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Declaration order is the byte order of the record, and CharSet.Ansi makes each Char one
        ''' byte. The fields therefore add up to 196 bytes: 2+2+2, two 4-byte dates, a 2-byte
        ''' Status, twelve 2-byte TransType slots, twelve 4-byte start dates, twelve 4-byte end
        ''' dates, four 4-byte audit fields, a 4-byte TimeStamp and a 40-byte Rfu. Reordering or
        ''' resizing any field shifts every later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct


            ''' <summary>
            ''' Occupies offsets 0 to 1. WhNo follows at 2 to 3 and YrNo at 4 to 5, and the default
            ''' parse reads all three as plain text.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo() As Char

            ''' <summary>
            ''' Offsets 6 to 9. DateClosed follows at 10 to 13, and the default parse hands each
            ''' 4-byte value to COMPToVBDate.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateOpen() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateClosed() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status() As Char

            ''' <summary>
            ''' TransType_1 through TransType_12 fill offsets 16 to 39 and are copied in order into
            ''' TransType(0) through TransType(11) of the outer structure, so slot n here becomes
            ''' index n-1 there.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_1() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_2() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_3() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_4() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_5() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_6() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_7() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_8() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_9() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_10() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_11() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_12() As Char

            ''' <summary>
            ''' The twelve start dates fill offsets 40 to 87, four bytes each. TrStartDate_n lands
            ''' in TrStartDate(n-1).
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_1() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_2() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_3() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_4() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_5() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_6() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_7() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_8() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_9() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_10() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_11() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrStartDate_12() As Char

            ''' <summary>
            ''' The twelve end dates fill offsets 88 to 135, four bytes each. TrEndDate_n lands in
            ''' TrEndDate(n-1).
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_1() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_2() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_3() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_4() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_5() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_6() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_7() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_8() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_9() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_10() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_11() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TrEndDate_12() As Char

            ''' <summary>
            ''' DateAdded and DateChged sit at 136 and 140, and OprIdAdd and OprIdChg at 144 and
            ''' 148. The two dates go through date converters and the two operator fields through
            ''' HPStrToVBStr.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateAdded() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateChged() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdAdd() As Char

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdChg() As Char

            ''' <summary>
            ''' Offsets 152 to 155. Both parses narrow the converted value with CInt, so a value
            ''' outside the Integer range raises an overflow there.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeStamp() As Char

            ''' <summary>
            ''' The final 40 bytes, offsets 156 to 195. Only the default parse copies them out; the
            ''' QDBI branch leaves the outer Rfu as the constructor set it.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Rfu() As Char


            ''' <summary>
            ''' Marshals this instance into an unmanaged buffer of exactly the structure's size and
            ''' reads it back as one character per byte. The result is a 196-character string whose
            ''' positions match the field offsets above.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structsize)
                    ' The Finally frees the unmanaged buffer even when marshalling or copying
                    ' throws.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, structsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the string length equals structsize.
                    Return HPStruct.ByteArrayToString(byteArray)

                Catch e As Exception

                    ' The modal MsgBox runs before the rethrow, so the caller only sees the
                    ' ApplicationException after the box is dismissed. The original exception
                    ' survives only as text in the message, not as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text; Me supplies only the size and the type. The input
            ''' is right-padded with spaces to the structure size so the marshaller never reads past
            ''' the ANSI copy. For example, "01" becomes 196 characters, giving DiNo "01" and spaces
            ''' in every other field, and any characters beyond 196 are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct


                Try
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the padded text as ANSI bytes into unmanaged
                    ' memory, which is the same one-byte-per-character form the layout expects.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))
                    ' PtrToStructure fills each ByValArray from consecutive bytes in declaration
                    ' order.
                    Dim Retval As HPStruct = CType(Marshal.PtrToStructure(p, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(p)
                    Return Retval

                Catch e As Exception

                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts bytes to text with Chr, one character per byte, so the string is as long as
            ''' the array. A Nothing array yields a string of spaces as long as sHPInt's marshalled
            ''' size instead of raising an error.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try

                    Dim structsize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), structsize)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each Bte As Byte In byteArray
                        sb.Append(Chr(Bte))
                    Next
                    ByteArrayToString = sb.ToString()

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character as UTF-16 little-endian, so
                    ' "AB" gives four bytes. This is a different form from the
                    ' one-byte-per-character text that ByteArrayToString produces.
                    Return (New UnicodeEncoding).GetBytes(str)

                Catch e As Exception

                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Parses one record in the layout named by DataFormatString and returns a new FY_CONTROL.
        ''' The format is trimmed and uppercased before comparison, so " qdbi" selects QDBI, and any
        ''' other value, including an empty string, falls through to the default layout.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As FY_CONTROL

            Try
                Dim Retval As New FY_CONTROL(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed raw record is stored back into sQDBIInt, so that field holds
                        ' the last QDBI input after the call. The QDBI fields go through numeric
                        ' converters (HPUnsignedNumToVar, HPUnsignedNumToVBDate, QDBIYearToVBStr),
                        ' while the default layout uses text and COMP converters.
                        sQDBIInt = sQDBIInt.FromString(str)
                        Retval.DiNo = DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        Retval.WhNo = HPUnsignedNumToVar(sQDBIInt.WhNo, 0)
                        Retval.YrNo = QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        Retval.DateOpen = HPUnsignedNumToVBDate(sQDBIInt.DateOpen)
                        Retval.DateClosed = HPUnsignedNumToVBDate(sQDBIInt.DateClosed)
                        Retval.Status = HPStrToVBStr(sQDBIInt.Status)
                        ' Slot n of the raw record goes to index n-1, matching the ordering used
                        ' by the default branch below.
                        Retval.TransType(0) = HPStrToVBStr(sQDBIInt.TransType_1)
                        Retval.TransType(1) = HPStrToVBStr(sQDBIInt.TransType_2)
                        Retval.TransType(2) = HPStrToVBStr(sQDBIInt.TransType_3)
                        Retval.TransType(3) = HPStrToVBStr(sQDBIInt.TransType_4)
                        Retval.TransType(4) = HPStrToVBStr(sQDBIInt.TransType_5)
                        Retval.TransType(5) = HPStrToVBStr(sQDBIInt.TransType_6)
                        Retval.TransType(6) = HPStrToVBStr(sQDBIInt.TransType_7)
                        Retval.TransType(7) = HPStrToVBStr(sQDBIInt.TransType_8)
                        Retval.TransType(8) = HPStrToVBStr(sQDBIInt.TransType_9)
                        Retval.TransType(9) = HPStrToVBStr(sQDBIInt.TransType_10)
                        Retval.TransType(10) = HPStrToVBStr(sQDBIInt.TransType_11)
                        Retval.TransType(11) = HPStrToVBStr(sQDBIInt.TransType_12)
                        Retval.TrStartDate(0) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_1)
                        Retval.TrStartDate(1) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_2)
                        Retval.TrStartDate(2) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_3)
                        Retval.TrStartDate(3) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_4)
                        Retval.TrStartDate(4) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_5)
                        Retval.TrStartDate(5) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_6)
                        Retval.TrStartDate(6) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_7)
                        Retval.TrStartDate(7) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_8)
                        Retval.TrStartDate(8) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_9)
                        Retval.TrStartDate(9) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_10)
                        Retval.TrStartDate(10) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_11)
                        Retval.TrStartDate(11) = HPUnsignedNumToVBDate(sQDBIInt.TrStartDate_12)
                        Retval.TrEndDate(0) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_1)
                        Retval.TrEndDate(1) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_2)
                        Retval.TrEndDate(2) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_3)
                        Retval.TrEndDate(3) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_4)
                        Retval.TrEndDate(4) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_5)
                        Retval.TrEndDate(5) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_6)
                        Retval.TrEndDate(6) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_7)
                        Retval.TrEndDate(7) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_8)
                        Retval.TrEndDate(8) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_9)
                        Retval.TrEndDate(9) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_10)
                        Retval.TrEndDate(10) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_11)
                        Retval.TrEndDate(11) = HPUnsignedNumToVBDate(sQDBIInt.TrEndDate_12)
                        Retval.DateAdded = HPUnsignedNumToVBDate(sQDBIInt.DateAdded)
                        Retval.DateChged = HPUnsignedNumToVBDate(sQDBIInt.DateChged)
                        Retval.OprIdAdd = HPStrToVBStr(sQDBIInt.OprIdAdd)
                        Retval.OprIdChg = HPStrToVBStr(sQDBIInt.OprIdChg)
                        ' CInt narrows the converted value to Integer and raises an overflow if it
                        ' does not fit.
                        Retval.TimeStamp = CInt(HPUnsignedNumToVar(sQDBIInt.TimeStamp, 0))
                    Case Else
                        ' The default layout overwrites sHPInt with the parsed record, the same
                        ' way the QDBI branch overwrites sQDBIInt.
                        sHPInt = sHPInt.FromString(str)
                        Retval.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        Retval.WhNo = HPStrToVBStr(sHPInt.WhNo)
                        Retval.YrNo = HPStrToVBStr(sHPInt.YrNo)
                        ' Every date in this layout, including the twenty-four transaction dates
                        ' and the two audit dates, is decoded by COMPToVBDate.
                        Retval.DateOpen = COMPToVBDate(sHPInt.DateOpen)
                        Retval.DateClosed = COMPToVBDate(sHPInt.DateClosed)
                        Retval.Status = HPStrToVBStr(sHPInt.Status)
                        Retval.TransType(0) = HPStrToVBStr(sHPInt.TransType_1)
                        Retval.TransType(1) = HPStrToVBStr(sHPInt.TransType_2)
                        Retval.TransType(2) = HPStrToVBStr(sHPInt.TransType_3)
                        Retval.TransType(3) = HPStrToVBStr(sHPInt.TransType_4)
                        Retval.TransType(4) = HPStrToVBStr(sHPInt.TransType_5)
                        Retval.TransType(5) = HPStrToVBStr(sHPInt.TransType_6)
                        Retval.TransType(6) = HPStrToVBStr(sHPInt.TransType_7)
                        Retval.TransType(7) = HPStrToVBStr(sHPInt.TransType_8)
                        Retval.TransType(8) = HPStrToVBStr(sHPInt.TransType_9)
                        Retval.TransType(9) = HPStrToVBStr(sHPInt.TransType_10)
                        Retval.TransType(10) = HPStrToVBStr(sHPInt.TransType_11)
                        Retval.TransType(11) = HPStrToVBStr(sHPInt.TransType_12)
                        Retval.TrStartDate(0) = COMPToVBDate(sHPInt.TrStartDate_1)
                        Retval.TrStartDate(1) = COMPToVBDate(sHPInt.TrStartDate_2)
                        Retval.TrStartDate(2) = COMPToVBDate(sHPInt.TrStartDate_3)
                        Retval.TrStartDate(3) = COMPToVBDate(sHPInt.TrStartDate_4)
                        Retval.TrStartDate(4) = COMPToVBDate(sHPInt.TrStartDate_5)
                        Retval.TrStartDate(5) = COMPToVBDate(sHPInt.TrStartDate_6)
                        Retval.TrStartDate(6) = COMPToVBDate(sHPInt.TrStartDate_7)
                        Retval.TrStartDate(7) = COMPToVBDate(sHPInt.TrStartDate_8)
                        Retval.TrStartDate(8) = COMPToVBDate(sHPInt.TrStartDate_9)
                        Retval.TrStartDate(9) = COMPToVBDate(sHPInt.TrStartDate_10)
                        Retval.TrStartDate(10) = COMPToVBDate(sHPInt.TrStartDate_11)
                        Retval.TrStartDate(11) = COMPToVBDate(sHPInt.TrStartDate_12)
                        Retval.TrEndDate(0) = COMPToVBDate(sHPInt.TrEndDate_1)
                        Retval.TrEndDate(1) = COMPToVBDate(sHPInt.TrEndDate_2)
                        Retval.TrEndDate(2) = COMPToVBDate(sHPInt.TrEndDate_3)
                        Retval.TrEndDate(3) = COMPToVBDate(sHPInt.TrEndDate_4)
                        Retval.TrEndDate(4) = COMPToVBDate(sHPInt.TrEndDate_5)
                        Retval.TrEndDate(5) = COMPToVBDate(sHPInt.TrEndDate_6)
                        Retval.TrEndDate(6) = COMPToVBDate(sHPInt.TrEndDate_7)
                        Retval.TrEndDate(7) = COMPToVBDate(sHPInt.TrEndDate_8)
                        Retval.TrEndDate(8) = COMPToVBDate(sHPInt.TrEndDate_9)
                        Retval.TrEndDate(9) = COMPToVBDate(sHPInt.TrEndDate_10)
                        Retval.TrEndDate(10) = COMPToVBDate(sHPInt.TrEndDate_11)
                        Retval.TrEndDate(11) = COMPToVBDate(sHPInt.TrEndDate_12)
                        Retval.DateAdded = COMPToVBDate(sHPInt.DateAdded)
                        Retval.DateChged = COMPToVBDate(sHPInt.DateChged)
                        Retval.OprIdAdd = HPStrToVBStr(sHPInt.OprIdAdd)
                        Retval.OprIdChg = HPStrToVBStr(sHPInt.OprIdChg)
                        ' The TimeStamp is decoded with COMPToVar and then narrowed with CInt,
                        ' with the same overflow behaviour as the QDBI branch.
                        Retval.TimeStamp = CInt(COMPToVar(sHPInt.TimeStamp, 0))
                        ' Rfu is filled only on this path.
                        Retval.Rfu = HPStrToVBStr(sHPInt.Rfu)
                End Select
                ' Assigning the function name sets the return value that the successful path hands
                ' back.
                FromString = Retval

            Catch e As Exception

                MsgBox("Error in Public FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Ignores obj and serializes this instance through the format-aware AsString, so the
        ''' caller must invoke it on the record that is to be written.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed FY_CONTROL is a structure, so the cast to IMasterfileRetriever boxes a copy,
        ''' and the caller receives that boxed value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure
End Class
