' Converts D_FORM_CONTROL records between fixed-width text and structure fields, and declares the
' fields of D_HW_DETAIL. Two private layouts, HPStruct (84 characters) and QDBIStruct (143
' characters), define where each field sits in the text. Their FromString marshals a string into
' the layout and their AsString marshals it back. The public FromString picks a layout from a
' format name, parses the text into the matching shared layout field, then converts each column
' with a QSSHPNET helper into a new D_FORM_CONTROL. ObjectToString and StringToObject expose this
' through IMasterfileRetriever.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY


#Region "<< D_FORM_CONTROL >>"


    Partial Public Structure D_FORM_CONTROL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Record layout for the "HP" format, also used for any unrecognised format name. Each Char
        ''' array is marshalled inline at one byte per character, in the order declared, so the
        ''' field order and the SizeConst values set every offset. For example, DfcDiSsn takes bytes
        ''' 0-1, DfcFormNo takes bytes 4-9, the five control totals take bytes 32-51 and
        ''' DfcAuditTime takes bytes 80-83, for 84 in all. Reordering or resizing a field shifts
        ''' every field after it.
        ''' </summary>
        Private Structure HPStruct


            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DfcDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DfcRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DfcFormNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DfcRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DfcRefYear2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcSite() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DfcFormType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            ''' <summary>
            ''' In this layout the dates and the totals are 4 characters wide, while in QDBIStruct
            ''' the same columns are 8 characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DfcDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DfcDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcControlTotals_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcControlTotals_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcControlTotals_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcControlTotals_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcControlTotals_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcCalcTotals_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcCalcTotals_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcCalcTotals_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcCalcTotals_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcCalcTotals_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcAuditTime() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory with StructureToPtr, copies those bytes
            ''' back into a managed array, and turns each byte into one character. The result
            ''' therefore has exactly Marshal.SizeOf characters, which is 84 here.
            ''' </summary>
            Friend Function AsString() As String
                Try


                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf As IntPtr = Marshal.AllocHGlobal(len)
                    ' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
                    ' throws, so a bad field value does not leave the allocation behind.
                    Try
                        Marshal.StructureToPtr(Me, buf, True)
                        Marshal.Copy(buf, byteArray, 0, len)
                    Finally
                        Marshal.FreeHGlobal(buf)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' A failure is first shown to the user in a message box and then rethrown. The
                    ' new ApplicationException carries only the text of the message and the stack
                    ' trace; the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' Builds and returns a new HPStruct and leaves Me unchanged; Me supplies only the size
            ''' and the type. For example, "AB" is padded to 84 characters, so DfcDiSsn becomes "AB"
            ''' and every other field becomes spaces. With a string longer than 84 characters, only
            ''' its first 84 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.D_FORM_CONTROL.HPStruct
                Try


                    Dim len As Integer = Marshal.SizeOf(Me)

                    ' A Nothing str is passed through without padding instead of calling PadRight
                    ' on it.
                    Dim buf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' PtrToStructure reads the full record length, 84 bytes here, from the ANSI
                    ' copy, and StringToHGlobalAnsi adds only one null byte after the text, so a
                    ' shorter str is first padded with spaces to a full record.
                    Dim result As PERPAY.D_FORM_CONTROL.HPStruct = DirectCast(Marshal.PtrToStructure(buf, Me.GetType), PERPAY.D_FORM_CONTROL.HPStruct)
                    ' The buffer can be freed here because PtrToStructure has already built the
                    ' managed result.
                    Marshal.FreeHGlobal(buf)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Maps bytes to characters one for one, so the output length equals the input length.
            ''' structLen, taken from the shared sHPInt, is used only when byteArray is Nothing; the
            ''' result is then 84 spaces. AsString always passes an allocated array, so it never
            ''' reaches that branch.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try


                    Dim structLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structLen)
                    End If


                    Dim buff As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr keeps byte values 0-127 as the same character codes; values above
                        ' 127 are mapped through the current ANSI code page.
                        buff.Append(Chr(b))
                    Next
                    Return buff.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so an
            ''' 84-character record becomes 168 bytes. This differs from the one byte per character
            ''' that AsString and FromString use. A Nothing str makes GetBytes throw, which surfaces
            ''' as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Record layout for the "QDBI" format, 143 characters long. DfcDiSsn is 3 characters and
        ''' DfcRefYear is 4. There are no DfcRefDist or DfcRefYear2 columns. The dates, totals and
        ''' audit fields are 8 characters each. Offsets follow the declared order as in HPStruct:
        ''' for example, DfcDateStart starts at byte 23 and DfcAuditTime takes bytes 135-142.
        ''' </summary>
        Private Structure QDBIStruct


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DfcDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DfcFormNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DfcSite() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DfcFormType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcControlTotals_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcControlTotals_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcControlTotals_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcControlTotals_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcControlTotals_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcCalcTotals_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcCalcTotals_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcCalcTotals_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcCalcTotals_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcCalcTotals_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DfcAuditTime() As Char

            ''' <summary>
            ''' Same marshalling round trip as HPStruct.AsString, yielding exactly 143 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try


                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, buf, True)
                        Marshal.Copy(buf, byteArray, 0, len)
                    Finally
                        Marshal.FreeHGlobal(buf)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' Same as HPStruct.FromString but with a 143-character record; input beyond 143
            ''' characters is ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.D_FORM_CONTROL.QDBIStruct
                Try


                    Dim len As Integer = Marshal.SizeOf(Me)

                    Dim buf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' PtrToStructure reads 143 bytes here, so a shorter str is first padded with
                    ' spaces to 143 characters.
                    Dim result As PERPAY.D_FORM_CONTROL.QDBIStruct = DirectCast(Marshal.PtrToStructure(buf, Me.GetType), PERPAY.D_FORM_CONTROL.QDBIStruct)
                    Marshal.FreeHGlobal(buf)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try


                    ' When byteArray is Nothing, the result is 143 spaces, sized from the shared
                    ' sQDBIInt.
                    Dim structLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structLen)
                    End If


                    Dim buff As New StringBuilder
                    For Each b As Byte In byteArray
                        buff.Append(Chr(b))
                    Next
                    Return buff.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Two bytes per character, as in HPStruct; a 143-character record gives 286 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

        End Structure


        ''' <summary>
        ''' Parses str with the layout named by DataFormatString and returns a new D_FORM_CONTROL
        ''' built from the converted columns. The fields of the value this is called on are not
        ''' changed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.D_FORM_CONTROL
            Try


                ' The indexed assignments below write slots 0-4 of DfcControlTotals and
                ' DfcCalcTotals. They therefore need this constructor to have created both arrays
                ' with at least five elements.
                Dim tD_FORM_CONTROL As New PERPAY.D_FORM_CONTROL(Nothing)

                ' The format name is upper-cased and trimmed, so " qdbi " selects QDBI. Every
                ' other value, including "HP", an empty string or Nothing, falls to the HP branch.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The raw record is stored in the shared sQDBIInt, so it is overwritten on
                        ' every QDBI call and shared by every D_FORM_CONTROL value and by
                        ' concurrent calls. The fields below are read from it right after this
                        ' call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each Char array is first turned into a String and then converted by a
                        ' QSSHPNET helper chosen for that column's encoding.
                        tD_FORM_CONTROL.DfcDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DfcDiSsn), 2, "0", True)
                        tD_FORM_CONTROL.DfcRefYear = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DfcRefYear), "XX")
                        tD_FORM_CONTROL.DfcFormNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DfcFormNo), 0)
                        ' DfcRefDist and DfcRefYear2 are filled from the same DfcDiSsn and
                        ' DfcRefYear columns, with the same conversions, as the two fields above.
                        tD_FORM_CONTROL.DfcRefDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DfcDiSsn), 2, "0", True)
                        tD_FORM_CONTROL.DfcRefYear2 = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DfcRefYear), "XX")
                        tD_FORM_CONTROL.DfcNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DfcNo))
                        tD_FORM_CONTROL.DfcSite = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DfcSite))
                        tD_FORM_CONTROL.DfcFormType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DfcFormType))
                        tD_FORM_CONTROL.Filler = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                        ' QDBI dates go through HPUnsignedNumToVBDate on 8-character columns; the
                        ' HP branch uses COMPToVBDate on 4-character columns.
                        tD_FORM_CONTROL.DfcDateStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DfcDateStart))
                        tD_FORM_CONTROL.DfcDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DfcDateEnd))
                        ' Columns _1 to _5 go to array slots 0 to 4, in that order; the calculated
                        ' totals below follow the same mapping.
                        tD_FORM_CONTROL.DfcControlTotals(0) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcControlTotals_1), 2)
                        tD_FORM_CONTROL.DfcControlTotals(1) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcControlTotals_2), 2)
                        tD_FORM_CONTROL.DfcControlTotals(2) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcControlTotals_3), 2)
                        tD_FORM_CONTROL.DfcControlTotals(3) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcControlTotals_4), 2)
                        tD_FORM_CONTROL.DfcControlTotals(4) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcControlTotals_5), 2)
                        tD_FORM_CONTROL.DfcCalcTotals(0) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcCalcTotals_1), 2)
                        tD_FORM_CONTROL.DfcCalcTotals(1) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcCalcTotals_2), 2)
                        tD_FORM_CONTROL.DfcCalcTotals(2) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcCalcTotals_3), 2)
                        tD_FORM_CONTROL.DfcCalcTotals(3) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcCalcTotals_4), 2)
                        tD_FORM_CONTROL.DfcCalcTotals(4) = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DfcCalcTotals_5), 2)
                        tD_FORM_CONTROL.DfcAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DfcAuditId))
                        tD_FORM_CONTROL.DfcAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DfcAuditDate))
                        tD_FORM_CONTROL.DfcAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DfcAuditTime), 0)

                    Case Else '"HP"
                        ' The HP record is kept in the shared sHPInt, with the same
                        ' overwrite-per-call behaviour as sQDBIInt above.
                        sHPInt = sHPInt.FromString(str)
                        tD_FORM_CONTROL.DfcDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcDiSsn))
                        tD_FORM_CONTROL.DfcRefYear = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcRefYear))
                        tD_FORM_CONTROL.DfcFormNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DfcFormNo), 0)
                        tD_FORM_CONTROL.DfcRefDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcRefDist))
                        tD_FORM_CONTROL.DfcRefYear2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcRefYear2))
                        tD_FORM_CONTROL.DfcNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcNo))
                        tD_FORM_CONTROL.DfcSite = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcSite))
                        tD_FORM_CONTROL.DfcFormType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcFormType))
                        tD_FORM_CONTROL.Filler = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                        tD_FORM_CONTROL.DfcDateStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DfcDateStart))
                        tD_FORM_CONTROL.DfcDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DfcDateEnd))
                        ' HP totals are 4-character columns read by COMP3ToVar, whereas the QDBI
                        ' branch reads 8-character columns with QDBISignedNumToVar.
                        tD_FORM_CONTROL.DfcControlTotals(0) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcControlTotals_1), 5, 2)
                        tD_FORM_CONTROL.DfcControlTotals(1) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcControlTotals_2), 5, 2)
                        tD_FORM_CONTROL.DfcControlTotals(2) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcControlTotals_3), 5, 2)
                        tD_FORM_CONTROL.DfcControlTotals(3) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcControlTotals_4), 5, 2)
                        tD_FORM_CONTROL.DfcControlTotals(4) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcControlTotals_5), 5, 2)
                        tD_FORM_CONTROL.DfcCalcTotals(0) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcCalcTotals_1), 5, 2)
                        tD_FORM_CONTROL.DfcCalcTotals(1) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcCalcTotals_2), 5, 2)
                        tD_FORM_CONTROL.DfcCalcTotals(2) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcCalcTotals_3), 5, 2)
                        tD_FORM_CONTROL.DfcCalcTotals(3) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcCalcTotals_4), 5, 2)
                        tD_FORM_CONTROL.DfcCalcTotals(4) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DfcCalcTotals_5), 5, 2)
                        tD_FORM_CONTROL.DfcAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DfcAuditId))
                        tD_FORM_CONTROL.DfcAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DfcAuditDate))
                        ' DfcAuditTime uses COMPToVar here and HPUnsignedNumToVar in the QDBI
                        ' branch.
                        tD_FORM_CONTROL.DfcAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DfcAuditTime), 0)

                End Select
                Return tD_FORM_CONTROL

            Catch ex As Exception
                ' If the inner FromString or a converter it calls fails, the inner handler has
                ' already shown a message box and wrapped the error. This handler then shows a
                ' second box and wraps that text again.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_FORM_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Delegates to this structure's format-aware AsString, passing the format name through
        ''' unchanged and building the string from this value.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new D_FORM_CONTROL built by FromString, boxed to the interface type; this
        ''' value is left as it was.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
#End Region





#Region "<< D_HW_DETAIL >>"

    Partial Public Structure D_HW_DETAIL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are reference types, so a default D_HW_DETAIL leaves both as Nothing.
        ''' Copying the structure copies the references, so the copies share one dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        'For VB 6 Code Compatibility...
        Public IsDirty As Boolean

        Public DhwDiSsn As String
        Public DhwSsn0 As Integer
        Public DhwSsn As Integer
        Public DhwDiSeq As String
        Public DhwSsnSeq0 As Integer
        Public DhwSsnSeq As Integer
        Public DhwSeq As String
        Public DhwType As String
        Public DhwData As String
        Public DhwAuditId As String
        Public DhwAuditDate As Date
        Public DhwAuditTime As Integer
        ''' <summary>
        ''' Each layout instance is shared by every D_HW_DETAIL value and is created once, when the
        ''' type is initialised.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read; it gives callers a constructor that creates Tag and
        ''' ExtraData, since a VB structure cannot declare its own parameterless Sub New.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure
#End Region



End Class
