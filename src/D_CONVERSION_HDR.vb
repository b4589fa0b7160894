' Converts conversion-header records between structures and fixed-width text. QDBIStruct lays the
' record out as twelve character arrays that marshal one byte per character, in field order, into
' 95 bytes. AsString marshals a copy of the structure into unmanaged memory, copies those bytes
' out and turns each byte into a character. FromString runs the other way: it pads the text to
' record length, writes it as ANSI bytes and marshals those bytes into a new structure. HPStruct
' has the same four helpers, sized from its own marshalled layout.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    ''' SYSTEM CONVERSION RECORD HEADER
    Partial Public Structure D_CONVERSION_HDR
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Field order and SizeConst values fix each field's byte offset. Widening or reordering
        ''' one field shifts every field after it and changes the 95-byte record length that
        ''' AsString, FromString and GetSize rely on. Fields marked with numeric pictures are still
        ''' held as characters, so dates and times stay as digit text and are not parsed here.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' 001-003 MASTERFILE DISTRICT NUMBER
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DchDistNo() As Char 'PIC X(03).
            ''' <summary>
            ''' 004-007 MASTERFILE YEAR NUMBER
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DchYearNo() As Char 'PIC X(04).
            ''' <summary>
            ''' 008-013 CONVERSION RECORD ID
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DchCnvId() As Char 'PIC X(06).
            ''' <summary>
            ''' 014-043 CONVERSION NAME or DESCRIPTION
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DchName() As Char 'PIC X(30).
            ''' <summary>
            ''' 044-045 SYSTEM/PROGRAM STATUS FLAGS
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DchRfuFlag1() As Char 'PIC X(02).
            ''' <summary>
            ''' 046-047 DCH-RFU-FLAG2
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DchRfuFlag2() As Char 'PIC X(02).
            ''' <summary>
            ''' 048-055 LAST USED USER ID
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchLastUsedId() As Char 'PIC X(08).
            ''' <summary>
            ''' 056-063 LAST USED DATE
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchLastUsedDate() As Char 'PIC 9(08).
            ''' <summary>
            ''' 064-071 LAST USED TIME
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchLastUsedTime() As Char 'PIC 9(08).
            ''' <summary>
            ''' 072-079 LAST AUDIT USER ID
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchAuditId() As Char 'PIC X(08).
            ''' <summary>
            ''' 080-087 LAST AUDIT DATE
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchAuditDate() As Char 'PIC 9(08).
            ''' <summary>
            ''' 088-095 LAST AUDIT TIME
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DchAuditTime() As Char 'PIC 9(08).
            ''' <summary>
            ''' Returns the record as a string with one character per marshalled byte. The unmanaged
            ''' buffer only stages the bytes for the copy into item.
            ''' </summary>
            Friend Function AsString() As String
                Dim oResult As String = Nothing
                Try
                    ' The size is measured from the marshalled layout, not the managed one, so it
                    ' matches the bytes StructureToPtr writes.
                    Dim itemSize As Int32 = Marshal.SizeOf(Me)
                    Dim item(Marshal.SizeOf(Me) - 1) As Byte
                    Dim managedItemPtr As IntPtr = Marshal.AllocHGlobal(itemSize)
                    Try
                        ' Writes each character array into the buffer at its layout offset, one
                        ' ANSI byte per character.
                        Marshal.StructureToPtr(Me, managedItemPtr, True)
                        Marshal.Copy(managedItemPtr, item, 0, itemSize)
                    Finally
                        ' Freeing in Finally releases the buffer even when marshalling fails,
                        ' before the outer Catch reports the error.
                        Marshal.FreeHGlobal(managedItemPtr)
                    End Try
                    ' Conversion runs after the buffer is freed because it needs only the managed
                    ' copy in item.
                    oResult = ByteArrayToString(item)
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it. The error is then
                    ' rethrown as ApplicationException, carrying the original message and stack
                    ' trace as text, so callers see ApplicationException rather than the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oResult
            End Function
            ''' <summary>
            ''' Reads the first record-length bytes of the ANSI form of str into a new structure.
            ''' A shorter str is first padded with spaces to a full record, for example 95
            ''' characters for this layout.
            ''' Me is not changed; the parsed copy is returned.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim oResult As QDBIStruct = Nothing
                Try
                    Dim itemSize As Int32 = Marshal.SizeOf(Me)
                    ' A 13-character key of district, year and id becomes 95 bytes, with trailing
                    ' spaces filling the name, flags, user ids, dates and times. Text longer than
                    ' 95 characters is converted in full, but only its first 95 bytes are read.
                    Dim item As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(itemSize)))
                    ' PtrToStructure returns a boxed Object, which CType then unboxes into
                    ' oResult.
                    Dim tRet = Marshal.PtrToStructure(item, Me.GetType())
                    oResult = CType(tRet, QDBIStruct)
                    ' The buffer can be released here because the structure now holds its own
                    ' arrays.
                    Marshal.FreeHGlobal(item)
                    Return oResult
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps bytes 0-127 to ASCII and higher bytes through the system ANSI code page,
            ''' mirroring the ANSI encoding FromString uses. The string grows by concatenation, one
            ''' character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record length comes from the shared sQDBIInt instance and is used only
                    ' in the Nothing case.
                    Dim recordLength As Int32 = Marshal.SizeOf(sQDBIInt)
                    Dim tRetStr As String = ""
                    ' A Nothing array yields a blank record of record length, for example 95
                    ' spaces, instead of Nothing, so the caller still gets a fixed-width value.
                    If byteArray Is Nothing Then Return New String(Space(1), recordLength)
                    For Each ch As Byte In byteArray
                        tRetStr &= Chr(ch).ToString
                    Next
                    Return tRetStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so a 95-character record
            ''' gives 190 bytes. This is unlike the one-byte ANSI form that FromString marshals.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Works like QDBIStruct.AsString, but the byte count comes from HPStruct's own
            ''' marshalled layout, so the string length equals the HP record size.
            ''' </summary>
            Friend Function AsString() As String
                Dim oResult As String = Nothing
                Try
                    Dim itemSize As Int32 = Marshal.SizeOf(Me)
                    Dim item(Marshal.SizeOf(Me) - 1) As Byte
                    Dim managedItemPtr As IntPtr = Marshal.AllocHGlobal(itemSize)
                    Try
                        Marshal.StructureToPtr(Me, managedItemPtr, True)
                        Marshal.Copy(managedItemPtr, item, 0, itemSize)
                    Finally
                        Marshal.FreeHGlobal(managedItemPtr)
                    End Try
                    oResult = ByteArrayToString(item)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oResult
            End Function
            ''' <summary>
            ''' Pads to the HP record size rather than the QDBI one. Text built for one layout
            ''' therefore parses correctly into the other only when both sizes and field offsets
            ''' agree.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim oResult As HPStruct = Nothing
                Try
                    Dim itemSize As Int32 = Marshal.SizeOf(Me)
                    Dim item As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(itemSize)))
                    Dim tRet = Marshal.PtrToStructure(item, Me.GetType())
                    oResult = CType(tRet, HPStruct)
                    Marshal.FreeHGlobal(item)
                    Return oResult
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' For a Nothing array, the blank-record length comes from sHPInt, so it
                    ' matches HPStruct's size rather than QDBIStruct's.
                    Dim recordLength As Int32 = Marshal.SizeOf(sHPInt)
                    Dim tRetStr As String = ""
                    If byteArray Is Nothing Then Return New String(Space(1), recordLength)
                    For Each ch As Byte In byteArray
                        tRetStr &= Chr(ch).ToString
                    Next
                    Return tRetStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same as the QDBIStruct helper: UTF-16 bytes, two per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
