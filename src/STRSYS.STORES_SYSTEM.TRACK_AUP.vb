' Converts fixed-width record layouts to and from strings with one character per byte, and reports
' each layout's record width. Inside STORES_SYSTEM, HPStruct and QDBIStruct follow the same path.
' AsString marshals the structure into a temporary unmanaged buffer, copies the bytes out and
' turns each byte into one character. FromString pads a string to the record width, copies it to
' unmanaged memory as ANSI and marshals a new structure back from it. TRACK_AUP keeps one shared
' default instance of each layout, so GetSize can measure either width from a format name: "QDBI"
' selects the QDBIStruct layout and anything else selects HPStruct. Each method here that catches
' an exception shows a message box and then throws an ApplicationException carrying the original
' message and stack trace as text.
Option Strict On
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

#Region "Fields"
#Region "Structures"
    Partial Public Structure STORES_SYSTEM
        Implements IMasterfileRetriever

#Region "HPStruct"

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Returns the record as a string with one character per byte of its marshaled form, so
            ''' the string length equals Marshal.SizeOf of HPStruct, and FromString accepts that
            ''' string as input.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The unmanaged buffer, the managed array and the copy length all come from
                    ' Marshal.SizeOf, so all three agree on the record width.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim br(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr = Marshal.AllocHGlobal(intSize)

                    Try
                        ' StructureToPtr writes the fields into the buffer in their marshaled
                        ' layout, and Copy then moves exactly intSize bytes into br.
                        Marshal.StructureToPtr(Me, myPtr, True)
                        Marshal.Copy(myPtr, br, 0, intSize)
                    Finally
                        ' Finally releases the unmanaged buffer even when marshaling or copying
                        ' throws, and it runs before the outer Catch.
                        Marshal.FreeHGlobal(myPtr)
                    End Try
                    Return ByteArrayToString(br)

                Catch Ex As Exception
                    ' The message box is modal, so the throw below waits until the user closes it;
                    ' the caller then gets an ApplicationException whose text holds the original
                    ' message and stack trace.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Builds and returns a new HPStruct from text; Me supplies only the type and size, and
            ''' its own fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STORES_SYSTEM.HPStruct
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = IntPtr.Zero
                    Dim tempAssetMasterStruct As STORES_SYSTEM.HPStruct

                    ' Each character becomes one ANSI byte. PtrToStructure then reads the full
                    ' HPStruct width from that buffer, so a shorter str is first padded with
                    ' spaces to that width.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    tempAssetMasterStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), STORES_SYSTEM.HPStruct)
                    ' The ANSI copy is freed once PtrToStructure has copied its contents into the
                    ' managed structure.
                    Marshal.FreeHGlobal(ptr)

                    Return tempAssetMasterStruct

                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Turns a byte array into a string of equal length, one character per byte, which
            ''' gives the string form that AsString returns.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim iSize As Integer

                Try
                    ' iSize matters only when byteArray is Nothing, where it sets the width of the
                    ' blank record; otherwise the result length follows the array.
                    iSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' Space(1) is one space, CChar takes it as a Char, and New String repeats
                        ' it iSize times, giving a blank record of the HPStruct width.
                        Return New String(CChar(Space(1)), iSize)
                    End If

                    Dim sb As New StringBuilder
                    Dim B As Byte

                    For Each B In byteArray
                        ' Chr maps values 0 through 127 directly and bytes above 127 through the
                        ' current ANSI code page, so each byte still yields exactly one character.
                        sb.Append(Chr(B))
                    Next

                    Return sb.ToString


                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian through UnicodeEncoding, two bytes per
            ''' character, unlike the one-byte-per-character path of AsString and FromString; for
            ''' example, "AB" gives four bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    ' A Nothing str makes GetBytes throw, and the Catch below turns that into the
                    ' message box and an ApplicationException.
                    Return encoding.GetBytes(str)

                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

#End Region
#Region "QDBIStruct"

        ''' <summary>
        ''' Sequential layout with Pack 1 and the ANSI charset places each field right after the
        ''' previous one with no padding, and each Char marshals as one byte, so each field's offset
        ''' is the running sum of the SizeConst values before it; for example, WhNo starts at offset
        ''' 3 and YrNo at offset 5.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each ByValArray field is a fixed slot of SizeConst bytes in the record, so changing
            ''' any size or order shifts every later field and the total width that GetSize reports.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DefaultTax() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend SurchgPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AddSurcharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GenPoRec() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PoFu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PoOb() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PrintPo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend UsingFin() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend OneAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend EditSc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend EditWh() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend EditWl() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LevelRestrict() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Level1Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Level2Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Level3Flag() As Char
            ''' <summary>
            ''' Rfu covers offsets 65 through 80, so the seven 50-byte account class fields that
            ''' follow occupy offsets 81 through 430.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend WhScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend WhRvAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend WhRfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend ScScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend ScRfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend SkScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend SkRfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AdjObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend RecObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend SkObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend RestockFee() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend RestockFeeInd() As Char
            ''' <summary>
            ''' By the running sum, IssExtDays starts at offset 465 and the twelve 2-byte
            ''' DateControl fields after DateFlag cover offsets 471 through 494.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend IssExtDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DateControl_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GlMode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend TimeStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend AdjOffsetAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend RecOffsetAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend SkOffsetAcct() As Char
            ''' <summary>
            ''' AssetAcct is the last field; it starts at offset 687 and ends the record at 737
            ''' bytes, the width that AsString, FromString and GetSize all use for this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend AssetAcct() As Char

            ''' <summary>
            ''' Follows the same steps as HPStruct.AsString; for this layout the result is always
            ''' 737 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim br(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr = Marshal.AllocHGlobal(intSize)

                    Try
                        Marshal.StructureToPtr(Me, myPtr, True)
                        ' Exactly intSize bytes are copied, so br holds the whole record and
                        ' nothing past it.
                        Marshal.Copy(myPtr, br, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(myPtr)
                    End Try
                    Return ByteArrayToString(br)

                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Builds a new record from text. Me supplies only the type, and its own fields are
            ''' left unchanged. A shorter str is first padded with spaces to the full record width
            ''' (737 characters for this layout), because PtrToStructure reads that many bytes
            ''' from the ANSI copy. Characters past that width are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STORES_SYSTEM.QDBIStruct
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = IntPtr.Zero
                    Dim tempAssetMasterStruct As STORES_SYSTEM.QDBIStruct

                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    tempAssetMasterStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), STORES_SYSTEM.QDBIStruct)
                    ' The unmanaged copy is no longer needed once the structure has been built
                    ' from it.
                    Marshal.FreeHGlobal(ptr)

                    Return tempAssetMasterStruct

                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Follows the same conversion as HPStruct.ByteArrayToString, except that a Nothing
            ''' array yields 737 spaces, the width measured from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim iSize As Integer

                Try
                    ' With a non-Nothing array the result length follows the array, so iSize only
                    ' sets the width of the blank record.
                    iSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If

                    Dim sb As New StringBuilder
                    Dim B As Byte

                    For Each B In byteArray
                        sb.Append(Chr(B))
                    Next

                    Return sb.ToString


                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the HPStruct version; a 737-character record string
            ''' would become 1474 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)

                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

#End Region

    End Structure

    Partial Public Structure TRACK_AUP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Holds any caller-supplied object; New(String) sets it to a fresh Object.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Nothing in a default TRACK_AUP value, because only New(String) creates the dictionary;
        ''' code that adds entries needs that constructor or its own Nothing check.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These shared default instances serve here as arguments to Marshal.SizeOf, which depends
        ''' only on the layout and not on their field values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#Region "memory structures"
        ''' <summary>
        ''' Visual Basic structures cannot declare their own parameterless instance constructor, so
        ''' the ignored dummy argument lets callers run this initialization; New TRACK_AUP() alone
        ''' leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the size of a strsys record  by returning interopsizeof for this class.
        ''' </summary>
        ''' <returns>integer. length of record.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Any value that is not "QDBI" after trimming and upper-casing, including Nothing or
            ' an empty string, falls through to the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' For example, GetSize(" qdbi ") becomes "QDBI" after upper-casing and trimming
                ' and takes this branch.
                Try
                    ' For the QDBIStruct layout this returns 737.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch Ex As Exception

                    ' The failure is shown to the user and then rethrown as an
                    ' ApplicationException, in the same pattern as the conversion methods.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>TRACK_AUP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>TRACK_AUP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try
            Else   ' a variable length file.  determine length of largest possible record.  sHPInt is instance of formatted record.

                Try
                    ' Returns the HPStruct marshaled width, measured from the shared default
                    ' instance in the same way as the QDBI branch.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch Ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>TRACK_AUP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString, MsgBoxStyle.OkOnly)

                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>TRACK_AUP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try
            End If

        End Function

#End Region

    End Structure
#End Region
#End Region
End Class
