' Converts fixed-width records between a string and a structure of fixed-length ANSI character
' fields, and reports the byte size of a record layout. FromString copies a string into unmanaged
' memory and reads it back as a QDBIStruct. AsString does the reverse: it writes the structure out
' as bytes and hands them to ByteArrayToString, which turns each byte into one character. TXWCMP
' holds a typed record of dates, strings and five-slot arrays, and GetSize picks a layout by
' format name. Its shared default instances, sHPInt and sQDBIInt, serve only to measure sizes.
' Every method shows a message box on failure and then rethrows the error as an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure TXUTRET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        'QDBI Structure
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' With Sequential layout, CharSet.Ansi and ByValArray, each field takes exactly
            ''' SizeConst bytes, one byte per Char, with no separators. The offsets add up in
            ''' declaration order: EffDate 0-7, AuditDate 8-15, AuditId 16-23, Comment 24-53, the
            ''' five 6-byte rates 54-83, and RateTableValid 84-85. Reordering or resizing any field
            ''' shifts every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxutretEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxutretAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxutretAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxutretComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretCeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretCrRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretNeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretNrRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretNr401kRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretRateTableValid() As Char
            ''' <summary>
            ''' The ten-slot groups are stored one kind at a time, not as ten interleaved entries,
            ''' so slot n of XRs sits at offset 86 + 2 × (n − 1). For example, XRs_3 starts at 90,
            ''' and this group ends at byte 105.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxutretXRs_10() As Char
            ''' <summary>
            ''' XSded_n starts at offset 106 + 4 × (n − 1), so XSded_10 starts at 142 and the group
            ''' ends at 145.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXSded_10() As Char
            ''' <summary>
            ''' The seven 6-byte rate groups each take 60 bytes. XEeRate starts at 146, XBoRate at
            ''' 206, XErRate at 266, X401kRate at 326, X457Rate at 386 and XOthRate at 446. Slot n
            ''' of a group starts 6 × (n − 1) bytes after the group's start.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXEeRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXBoRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXErRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX401kRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretX457Rate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxutretXOthRate_10() As Char
            ''' <summary>
            ''' XFund takes bytes 506-545 at four bytes per slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxutretXFund_10() As Char
            ''' <summary>
            ''' The one-byte XUsrsType slots take bytes 546-555.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXUsrsType_10() As Char
            ''' <summary>
            ''' XEeTs takes bytes 556-565, so the record ends at index 565 and Marshal.SizeOf
            ''' reports 566.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxutretXEeTs_10() As Char

            ''' <summary>
            ''' Produces the record as text of exactly SizeOf(Me) characters. It copies the
            ''' structure into unmanaged memory, copies that memory into a byte array, and converts
            ''' the bytes one to one.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf boxes the structure and measures its declared layout, not the
                    ' contents of its arrays, so the result is 566 whatever the fields hold.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim vByte(Marshal.SizeOf(Me) - 1) As Byte

                    ' StructureToPtr can write only to a pointer, so a temporary HGlobal block is
                    ' needed. The Finally releases it even when StructureToPtr or Copy throws.
                    Dim pMem As IntPtr = Marshal.AllocHGlobal(intSize)
                    Try
                        ' Under CharSet.Ansi, each Char in a ByValArray field is converted to a
                        ' single byte at that field's offset.
                        Marshal.StructureToPtr(Me, pMem, True)
                        Marshal.Copy(pMem, vByte, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(pMem)
                    End Try

                    ' ByteArrayToString yields one character per byte, so a 566-byte buffer comes
                    ' back as a 566-character string.
                    Return ByteArrayToString(vByte)
                Catch anExcept As Exception
                    ' The dialog appears before the exception propagates, so callers see it even
                    ' if they catch the error. Only the message and stack trace of the inner
                    ' exception survive, as text, in the new ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new structure and leaves Me unchanged. Me supplies only the
            ''' record size and the target type.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim Obj As Object
                    Dim intSize As Integer = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per character. A string longer than the
                    ' record is not cut, and PtrToStructure simply reads its first bytes. A
                    ' Nothing string is passed on unpadded.
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize))) 'copy to hglobal
                    ' PtrToStructure reads a full record of SizeOf(Me) bytes from the buffer, so
                    ' a shorter str is first padded with spaces to 566 characters.
                    Obj = Marshal.PtrToStructure(pStr, Me.GetType) 'marshall pointer to object
                    ' CType unboxes the object into a structure value. The result's Char arrays
                    ' are managed copies, independent of the unmanaged buffer.
                    FromString = CType(Obj, QDBIStruct) 'cast object back to structure
                    ' The buffer can be freed here because the structure no longer refers to it.
                    Marshal.FreeHGlobal(pStr)

                Catch anExcept As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds a string with one character per input byte, which keeps the record's
            ''' positions the same in the text as in the bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The size matters only for a Nothing array, which is turned into a string of
                    ' spaces as long as the sQDBIInt layout rather than an empty string.
                    Dim intSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), intSize)

                    Dim strRetVal As String = ""
                    ' Each byte becomes one character through Chr, so bytes 0-127 keep their codes
                    ' and the string length always equals the array length. Appending one
                    ' character at a time rebuilds the string on each pass.
                    For Each intTest As Byte In byteArray
                        strRetVal &= Chr(intTest).ToString
                    Next

                    Return strRetVal

                Catch anExcept As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, and GetBytes adds no byte-order mark, so
            ''' each character becomes two bytes. A 566-character record therefore yields 1132
            ''' bytes, which is not the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim Encoding As New UnicodeEncoding
                    Return Encoding.GetBytes(str)
                Catch anExcept As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXUTRET.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

    Partial Public Structure TXWCMP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Only the New(dummy) constructor creates Tag and ExtraData. A structure made with New
        ''' TXWCMP() or Nothing leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' These typed fields hold values as Date, String and Double rather than the fixed-width
        ''' characters of a marshalled layout.
        ''' </summary>
        Public TxwcmpEffDate As Date
        Public TxwcmpAuditDate As Date
        Public TxwcmpAuditId As String
        Public TxwcmpComment As String
        ''' <summary>
        ''' ArraySize(5) marks the intended slot count, but the arrays stay Nothing until the
        ''' constructor runs.
        ''' </summary>
        <ArraySize(5)> Public TxwcmpRate() As Double
        <ArraySize(5)> Public TxwcmpCapFlag() As String
        <ArraySize(5)> Public TxwcmpMaxAmt() As Double

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so the unused dummy argument
        ''' selects this one. ReDim with an upper bound of 5 gives each array indices 0 through 5,
        ''' six elements.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim TxwcmpRate(5)
            ReDim TxwcmpCapFlag(5)
            ReDim TxwcmpMaxAmt(5)
        End Sub

        ''' <summary>
        ''' Both are default instances used only as size templates. For a structure, Nothing means
        ''' the default value, not a null reference, so Marshal.SizeOf can box and measure them.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Returns the byte length of one record in the chosen layout, read from the layout
        ''' attributes through the shared template instances.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the comparison, so "qdbi" also selects
            ' QDBI. Any other value, including Nothing or an empty string, falls through to the
            ' HPStruct size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch anExcept As Exception
                    ' The two branches report different names, GetSizeQDBI and GetSizeMPE, so the
                    ' message shows which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXWCMP.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXWCMP.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch anExcept As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXWCMP.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXWCMP.  message>" & anExcept.Message.ToString & "<stacktrace>" & anExcept.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure


End Class
