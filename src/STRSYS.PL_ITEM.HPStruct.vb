Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class STRSYS




#Region "Structure & Class definitions for accessing HP3000 TELTANOR Datafiles"

#Region "TELTANOR HP3000 PlItem"

    Partial Public Structure PL_ITEM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record of 262 single-byte characters. Sequential layout with Pack 1 leaves
        ''' no gaps between fields, and the Ansi char set stores each Char as one byte. So each
        ''' field sits at a fixed offset given by the SizeConst values above it: DiNo is positions
        ''' 1-2, No 7-12, Zero 61-64, LineNo 77-80, Acctclass 115-154 and DsMsg 193-222. Reordering
        ''' fields or changing any SizeConst shifts every later field in the text written and read.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkWhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SkPlNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SkNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend IsDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend IsWhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend IsYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsPlNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsIsNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefWhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Zero As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDiNo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefWhNo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYrNo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Whouse As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Year As Char()
            ''' <summary>
            ''' Qty, FillAmt, CancAmt and BissAmt occupy positions 87-110, six characters each. They
            ''' are kept as text here, although PL_ITEM holds them as Double.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Qty As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend FillAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend CancAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend BissAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SiteNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Acctclass As Char()
            ''' <summary>
            ''' Cost is positions 155-160. The eight four-character fields after it fill positions
            ''' 161-192.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Cost As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateFilled As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeFilled As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdFill As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateAdded As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdAdd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatePrnPl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatePrnDs As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsMsg As Char()
            ''' <summary>
            ''' RfuData is the last field, positions 223-262, so its end marks the record width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend RfuData As Char()
            ''' <summary>
            ''' Return the contents of the structure as a .NET String
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' l and the array length come from the same layout size, 262, so Copy fills
                    ' the array exactly.
                    Dim l As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(l)
                    Try
                        ' The marshaller writes each Char array into its slot as one ANSI byte per
                        ' character, which forms the record image in the unmanaged block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, l)
                    Finally
                        ' Runs whether or not the copy succeeds, so the unmanaged block is
                        ' released before the method returns.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the returned string is 262 characters
                    ' long.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box is modal, so the wrapped exception reaches the caller only
                    ' after the user closes it.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' transfer the contents of the str parameter to the members of the structure
            ''' </summary>
            ''' <param name="str">the string with the data to be copied to the structure members</param>
            ''' <returns>STRSYS.PL_ITEM.HPStruct</returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim l As Integer = Marshal.SizeOf(Me)
                    ' Input is right-padded with spaces to 262 characters, so the ANSI copy is at
                    ' least as long as the width PtrToStructure reads. For example, "0105" yields
                    ' DiNo "01", WhNo "05" and blanks in every later field. Text past 262
                    ' characters is copied but not read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l)))
                    Dim hpst As HPStruct
                    ' PtrToStructure builds a new HPStruct with fresh Char arrays from the block.
                    ' The value this is called on supplies only the type, so its own fields are
                    ' not changed.
                    hpst = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The block is freed after the copy, so the returned structure does not depend
                    ' on it.
                    Marshal.FreeHGlobal(ptr)
                    Return hpst
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The width comes from HPStruct's layout, 262, whatever the shared copy
                    ' currently holds.
                    Dim sCount As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Nothing yields a blank record of 262 spaces instead of an empty string.
                        Return New [String](CChar(Space(1)), sCount)
                    Else
                        Dim sb As New StringBuilder
                        Dim byt As Byte
                        For Each byt In byteArray
                            ' Chr turns bytes 128-255 into characters through the current ANSI
                            ' code page, so non-ASCII results depend on the machine's settings.
                            sb.Append(Chr(byt))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, little-endian, so a
                    ' 262-character string becomes 524 bytes.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Parses one record of text into a new PL_ITEM. The format text picks the layout, and the
        ''' matching shared structure is filled from str. Each field's characters are then turned
        ''' into a String and passed to a conversion helper, and the helper's result goes into the
        ''' PL_ITEM field of the same name. The value this method is called on is not changed.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PL_ITEM
            Try
                ' The constructor's argument is not read. It gives the result a new Tag object and
                ' an empty ExtraData dictionary.
                Dim retval As New PL_ITEM(Nothing)
                ' Only "QDBI", after upper-casing and trimming, takes the first branch. Any other
                ' text, including an empty string, uses the 262-character layout.
                Dim formatString As String = Trim(UCase(DataFormatString))
                If formatString = "QDBI" Then
                    ' The parsed record replaces the Shared copy, which all PL_ITEM values use. It
                    ' stays there after the call until the next parse overwrites it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String(Char()) yields exactly the field's characters, including any
                    ' trailing spaces, and the helper receives them unchanged.
                    retval.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.WhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.YrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.No = HPStrToVBStr(New String(sQDBIInt.No))
                    retval.SkDiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.SkWhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.SkYrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.SkPlNo = HPStrToVBStr(New String(sQDBIInt.No))
                    retval.SkNo = HPStrToVBStr(New String(sQDBIInt.SkNo))
                    retval.IsDiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.IsWhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.IsYrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.IsPlNo = HPStrToVBStr(New String(sQDBIInt.No))
                    retval.IsIsNo = HPStrToVBStr(New String(sQDBIInt.IsIsNo))
                    retval.RefDiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.RefWhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.RefYrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.IsNo = HPStrToVBStr(New String(sQDBIInt.IsIsNo))
                    retval.RefDiNo1 = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.RefWhNo1 = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.RefYrNo1 = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.IsNo1 = HPStrToVBStr(New String(sQDBIInt.IsIsNo))
                    retval.LineNo = HPStrToVBStr(New String(sQDBIInt.LineNo))
                    retval.Dist = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    retval.Whouse = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    retval.Year = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    retval.Qty = QDBISignedNumToVar(New String(sQDBIInt.Qty), 2)
                    retval.FillAmt = QDBISignedNumToVar(New String(sQDBIInt.FillAmt), 2)
                    retval.CancAmt = QDBISignedNumToVar(New String(sQDBIInt.CancAmt), 2)
                    retval.BissAmt = QDBISignedNumToVar(New String(sQDBIInt.BissAmt), 2)
                    retval.SiteNo = HPUnsignedNumToVar(New String(sQDBIInt.SiteNo), 0)
                    retval.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                    retval.Cost = QDBISignedNumToVar(New String(sQDBIInt.Cost), 2)
                    retval.DateFilled = HPUnsignedNumToVBDate(New String(sQDBIInt.DateFilled))
                    retval.TimeFilled = HPUnsignedNumToVar(New String(sQDBIInt.TimeFilled), 0)
                    retval.OprIdFill = HPStrToVBStr(New String(sQDBIInt.OprIdFill))
                    retval.DateAdded = HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    retval.OprIdAdd = HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    retval.TimeStamp = HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                    retval.DatePrnPl = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePrnPl))
                    retval.DatePrnDs = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePrnDs))
                    retval.DsMsg = HPStrToVBStr(New String(sQDBIInt.DsMsg))
                Else
                    ' This branch reads each of the 44 HPStruct fields once, in layout order, so
                    ' positions in str map directly to PL_ITEM fields.
                    sHPInt = sHPInt.FromString(str)
                    retval.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    retval.WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
                    retval.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                    retval.No = HPStrToVBStr(New String(sHPInt.No))
                    retval.SkDiNo = HPStrToVBStr(New String(sHPInt.SkDiNo))
                    retval.SkWhNo = HPStrToVBStr(New String(sHPInt.SkWhNo))
                    retval.SkYrNo = HPStrToVBStr(New String(sHPInt.SkYrNo))
                    retval.SkPlNo = HPStrToVBStr(New String(sHPInt.SkPlNo))
                    retval.SkNo = HPStrToVBStr(New String(sHPInt.SkNo))
                    retval.IsDiNo = HPStrToVBStr(New String(sHPInt.IsDiNo))
                    retval.IsWhNo = HPStrToVBStr(New String(sHPInt.IsWhNo))
                    retval.IsYrNo = HPStrToVBStr(New String(sHPInt.IsYrNo))
                    retval.IsPlNo = HPStrToVBStr(New String(sHPInt.IsPlNo))
                    retval.IsIsNo = HPStrToVBStr(New String(sHPInt.IsIsNo))
                    retval.RefDiNo = HPStrToVBStr(New String(sHPInt.RefDiNo))
                    retval.RefWhNo = HPStrToVBStr(New String(sHPInt.RefWhNo))
                    retval.RefYrNo = HPStrToVBStr(New String(sHPInt.RefYrNo))
                    retval.IsNo = HPStrToVBStr(New String(sHPInt.IsNo))
                    retval.Zero = HPStrToVBStr(New String(sHPInt.Zero))
                    retval.RefDiNo1 = HPStrToVBStr(New String(sHPInt.RefDiNo1))
                    retval.RefWhNo1 = HPStrToVBStr(New String(sHPInt.RefWhNo1))
                    retval.RefYrNo1 = HPStrToVBStr(New String(sHPInt.RefYrNo1))
                    retval.IsNo1 = HPStrToVBStr(New String(sHPInt.IsNo1))
                    retval.LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
                    retval.Dist = HPStrToVBStr(New String(sHPInt.Dist))
                    retval.Whouse = HPStrToVBStr(New String(sHPInt.Whouse))
                    retval.Year = HPStrToVBStr(New String(sHPInt.Year))
                    ' The amounts are read from positions 87-110, six characters each, and the
                    ' helper's results are stored in Double fields.
                    retval.Qty = HPUnsignedNumToVar(New String(sHPInt.Qty), 0)
                    retval.FillAmt = HPUnsignedNumToVar(New String(sHPInt.FillAmt), 0)
                    retval.CancAmt = HPUnsignedNumToVar(New String(sHPInt.CancAmt), 0)
                    retval.BissAmt = HPUnsignedNumToVar(New String(sHPInt.BissAmt), 0)
                    retval.SiteNo = HPUnsignedNumToVar(New String(sHPInt.SiteNo), 0)
                    retval.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                    ' Cost, at positions 155-160, is the only field passed to COMP3ToVar.
                    retval.Cost = COMP3ToVar(New String(sHPInt.Cost), 9, 2)
                    ' DateFilled, DateAdded, DatePrnPl and DatePrnDs are the four-character slices
                    ' at positions 161-164, 173-176, 185-188 and 189-192.
                    retval.DateFilled = COMPToVBDate(New String(sHPInt.DateFilled))
                    retval.TimeFilled = COMPToVar(New String(sHPInt.TimeFilled), 0)
                    retval.OprIdFill = HPStrToVBStr(New String(sHPInt.OprIdFill))
                    retval.DateAdded = COMPToVBDate(New String(sHPInt.DateAdded))
                    retval.OprIdAdd = HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    retval.TimeStamp = COMPToVar(New String(sHPInt.TimeStamp), 0)
                    retval.DatePrnPl = COMPToVBDate(New String(sHPInt.DatePrnPl))
                    retval.DatePrnDs = COMPToVBDate(New String(sHPInt.DatePrnDs))
                    retval.DsMsg = HPStrToVBStr(New String(sHPInt.DsMsg))
                    ' RfuData takes the last 40 characters of the record, positions 223-262.
                    retval.RfuData = HPStrToVBStr(New String(sHPInt.RfuData))
                End If
                ' The result is a separate value. The shared structure still holds the parsed
                ' record.
                Return retval
            Catch ex As Exception
                ' A failure inside the internal FromString has already shown one box, so the user
                ' sees a second box that wraps the first message.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The text comes from this value's own fields, through
        ''' AsString with the same format text.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new PL_ITEM from FromString is boxed as the interface, and this value's fields stay
        ''' as they were.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

#End Region



#End Region

End Class
