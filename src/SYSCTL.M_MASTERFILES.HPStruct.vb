' Converts master-file records between a fixed-width character string and two private structures
' nested in M_MASTERFILES: HPStruct, which marshals to 466 bytes, and QDBIStruct, which marshals
' to 428 bytes. AsString boxes a structure, marshals it into a new unmanaged buffer, copies that
' buffer into a byte array and turns each byte into one character. FromString does the reverse: it
' pads the string, copies it to unmanaged memory as ANSI bytes and lets PtrToStructure split the
' bytes into the fields in declaration order. The two layouts agree for their first 116 characters
' and then diverge, because QDBIStruct gives every Start, Len and Seq field four characters
' instead of two and has no trailing 80-character block.
Imports LorroZo.QSSNETBase
Imports LorroZo.TELTANORNetShared
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

    Partial Public Structure M_MASTERFILES : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Field order and SizeConst values set the string layout that AsString and FromString use.
        ''' The structure marshals with sequential layout and the default ANSI character set, so
        ''' each Char array element takes one byte and the fields sit back to back. The total is 100
        ''' for the key, description and timestamp, plus seven 38-byte groups (Name 16, Start 2, Len
        ''' 2, Format 8, On 1, Tag 1, Filler 6, Seq 2) for 266, plus 20 and 80, giving 466.
        ''' Inserting, removing or resizing a field shifts every later offset.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Mfkey covers offsets 0 to 23. Desc follows at 24 to 83, so the first repeating group
            ''' begins at offset 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend Mfkey() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            ''' <summary>
            ''' The brackets let the keyword DateTime serve as a field name. This field covers
            ''' offsets 84 to 99.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend [DateTime]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbDescName() As Char
            ''' <summary>
            ''' VbDescStart covers offsets 116 and 117. From here on the two structures no longer
            ''' line up, because QDBIStruct's VbDescStart spans 116 to 119.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDescStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDescLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbDescFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDescOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDescTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbDescFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDescSeq() As Char
            ''' <summary>
            ''' Each group is 38 bytes, so group n, counting the Desc group as 0, starts at 100 +
            ''' 38n. For example, VbDistName starts at 138 and VbFieldName at 328.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbDistName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDistStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDistLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbDistFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDistOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDistTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbDistFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbDistSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbSiteName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbSiteStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbSiteLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbSiteFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbSiteOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbSiteTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbSiteFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbSiteSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbYearName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbYearStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbYearLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbYearFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbYearOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbYearTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbYearFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbYearSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbTagName1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagStart1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagLen1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbTagFormat1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagOn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagTag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbTagFiller1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagSeq1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbTagName2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagStart2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagLen2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbTagFormat2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagOn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagTag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbTagFiller2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbTagSeq2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbFieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbFieldStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbFieldLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbFieldFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbFieldOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbFieldTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbFieldFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VbFieldSeq() As Char
            ''' <summary>
            ''' MiscFlag20 starts at offset 366, which is 100 + 7 × 38.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char
            ''' <summary>
            ''' This block covers offsets 386 to 465, the last 80 bytes. QDBIStruct has no
            ''' counterpart, so although its groups are 42 bytes longer in total, it ends 38 bytes
            ''' shorter.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParmsRfu() As Char

            ''' <summary>
            ''' The result is exactly Marshal.SizeOf(Me) characters long, one character per
            ''' marshaled byte, so an instance gives 466 characters whose positions follow the
            ''' offsets above. Passing Me to the Marshal calls boxes a copy, so the instance itself
            ''' is left unchanged.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ReturnValue As String
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The Finally block releases the unmanaged buffer, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(mysize)
                    Try
                        ' This writes each Char array as ANSI bytes at its sequential offset in
                        ' the buffer.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, mysize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character through Chr, and bytes below 128 map to the
                    ' matching ASCII character, so FromString turns such characters back into the
                    ' same bytes.
                    ReturnValue = ByteArrayToString(arr)
                    Return ReturnValue
                Catch ex As Exception
                    ' Every method in this file reports failures the same way: it shows a message
                    ' box with the message and stack trace, then throws an ApplicationException
                    ' carrying the same text. The original exception is not attached as
                    ' InnerException, so callers get only the text.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves this instance unchanged, so the caller must
            ''' use the return value. PtrToStructure reads the full 466-byte layout from the buffer,
            ''' so a shorter str is first padded with spaces to 466 characters. The ANSI conversion
            ''' adds only one terminating zero.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed through without padding. A longer string is not cut, but
                    ' PtrToStructure reads only the first mysize bytes, so characters past
                    ' position 466 are ignored. Characters with no equivalent in the ANSI code
                    ' page are replaced during the conversion.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    ' The fields are filled in declaration order from the buffer. For example,
                    ' given AsString output, characters 0 to 23 land in Mfkey, 24 to 83 in Desc,
                    ' 100 to 115 in VbDescName, and so on. PtrToStructure returns Object, which is
                    ' converted to HPStruct on assignment.
                    Dim ReturnValue As HPStruct = Marshal.PtrToStructure(strPtr, Me.GetType)
                    ' ReturnValue already holds managed arrays filled from the buffer, so the
                    ' buffer can be released here.
                    Marshal.FreeHGlobal(strPtr)
                    Return ReturnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns bytes into a string with one character per byte. A Nothing array instead
            ''' yields a string of spaces whose length is the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(sHPInt)
                    ' New String(Char, Integer) repeats a single character, and Space(1) supplies
                    ' the space.
                    If byteArray Is Nothing Then Return New [String](Microsoft.VisualBasic.Space(1), mysize)

                    Dim strBuff As New StringBuilder
                    ' For example, the bytes 65, 66 and 32 give "AB ". A zero byte becomes a
                    ' Chr(0) character rather than ending the string, so a non-Nothing array
                    ' always yields byteArray.Length characters.
                    For Each c As Byte In byteArray
                        strBuff.Append(Microsoft.VisualBasic.Chr(c))
                    Next
                    Return strBuff.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, and GetBytes adds no byte order mark, so
            ''' the result has two bytes per character: "AB" gives 65, 0, 66, 0. That is twice the
            ''' size of the one-byte-per-character layout used by AsString and FromString. A Nothing
            ''' str makes GetBytes throw ArgumentNullException, which the Catch turns into an
            ''' ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The field names match HPStruct, but Start, Len and Seq in every group are four
            ''' characters wide, making each group 44 bytes, and there is no 80-character block. The
            ''' total is 100 + 7 × 44 + 20 = 428, and the offsets match HPStruct only up to 115.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend Mfkey() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend [DateTime]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbDescName() As Char
            ''' <summary>
            ''' VbDescStart covers offsets 116 to 119, where HPStruct has VbDescStart at 116 to 117
            ''' and VbDescLen at 118 to 119. A string built by one structure therefore splits
            ''' differently in the other from here on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDescStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDescLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbDescFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDescOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDescTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbDescFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDescSeq() As Char
            ''' <summary>
            ''' Group n starts at 100 + 44n, so VbDistName is at 144 and VbFieldName at 364.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbDistName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDistStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDistLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbDistFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDistOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbDistTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbDistFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbDistSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbSiteName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbSiteStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbSiteLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbSiteFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbSiteOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbSiteTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbSiteFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbSiteSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbYearName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbYearStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbYearLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbYearFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbYearOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbYearTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbYearFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbYearSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbTagName1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagStart1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagLen1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbTagFormat1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagOn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagTag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbTagFiller1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagSeq1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbTagName2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagStart2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagLen2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbTagFormat2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagOn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbTagTag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbTagFiller2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbTagSeq2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend VbFieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbFieldStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbFieldLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VbFieldFormat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbFieldOn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VbFieldTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VbFieldFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VbFieldSeq() As Char
            ''' <summary>
            ''' MiscFlag20 is the last field and covers offsets 408 to 427.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char

            ''' <summary>
            ''' This follows the same steps as HPStruct.AsString and yields a 428-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ReturnValue As String
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(mysize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, mysize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ReturnValue = ByteArrayToString(arr)
                    Return ReturnValue
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves this instance unchanged. The buffer is read
            ''' for the full 428-byte layout, so a shorter str is padded with spaces to 428
            ''' characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ' A 466-character string from HPStruct.AsString is not cut here. Only its
                    ' first 428 characters are read, and because the field widths differ, the
                    ' values land in different fields.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    ' With output from QDBIStruct.AsString the positions line up: characters 116
                    ' to 119 fill VbDescStart and 120 to 123 fill VbDescLen.
                    Dim ReturnValue As QDBIStruct = Marshal.PtrToStructure(strPtr, Me.GetType)
                    Marshal.FreeHGlobal(strPtr)
                    Return ReturnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure


    End Structure

End Class
