' Converts one employee credit-comment record between its .NET fields and two fixed-width text
' layouts: an 88-character HP layout, and a 104-character QDBI layout chosen by the format string.
' The public AsString fills a private marshalling structure (HPStruct or QDBIStruct) one field at
' a time through QSSHPNET helpers. That structure's own AsString then marshals itself to ANSI
' bytes and turns each byte into one character. FromString runs the other way: it pads the text to
' record length, marshals it into the matching structure, and decodes each fixed-width field into
' a new D_EMP_CRED_COM. Both directions keep their working structure in the sHPInt or sQDBIInt
' field, and each call overwrites it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


#Region "Public Structure (D_EMP_CRED_COM) - Describe the record structure for (D_EMP_CRED_COM)."

    Partial Public Structure D_EMP_CRED_COM
        Implements IMasterfileRetriever

#Region "Public Structure variables for (D_EMP_CRED_COM)."

        ''' <summary>
        ''' These are the record values callers read and write. A string field that is Nothing is
        ''' written as blanks of its field width. Numbers and dates are encoded by QSSHPNET helpers
        ''' that differ between the HP and QDBI layouts.
        ''' </summary>
        Public EcrcDiNo As String
        ''' <summary>
        ''' Only the HP layout writes and reads this field, so a QDBI round trip returns it as zero.
        ''' </summary>
        Public EcrcSsn0 As Integer
        Public EcrcSsn As Integer
        Public EcrcSeqNo As String
        Public EcrcDate As Date
        Public EcrcComment As String
        Public EcrcLine As String
        Public EcrcAutoLoadFlag As String
        Public EcrcRfuFlag1 As String
        Public EcrcAuditId As String
        Public EcrcAuditDate As Date
        Public EcrcAuditTime As Integer

#End Region

        ''' <summary>
        ''' This is the HP image of the record. Under ANSI marshalling each Char takes one byte, so
        ''' the SizeConst values sum to 88 bytes (2+1+9+2+4+50+4+2+2+4+4+4). The declaration order
        ''' of the fields is their position in the record text, so reordering them moves data in the
        ''' string.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcrcSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcSeqNo() As Char
            ''' <summary>
            ''' The four-character date fields and the audit time are filled by the COMP helpers in
            ''' the HP branch of the public AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcrcComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcRfuFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcAuditTime() As Char

            ''' <summary>
            ''' Builds the record text by marshalling this structure into SizeOf(Me) bytes of
            ''' unmanaged memory, copying those bytes back into a managed array and mapping each
            ''' byte to one character. The result is therefore exactly 88 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Dim FunctionReturnValue As String = ""
                Try
                    Dim lBufferSize As Integer = Marshal.SizeOf(Me)

                    ' The upper bound is SizeOf - 1 because a VB array declaration names the last
                    ' index, so the array holds exactly lBufferSize bytes for Marshal.Copy.
                    Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate unmanaged memory for byte array.
                    Dim pBuffer As IntPtr = Marshal.AllocHGlobal(lBufferSize)

                    ' Copy contents of structure to the allocated unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, pBuffer, True)

                        ' Copy from allocated unmanaged memory to the byte array.
                        Marshal.Copy(pBuffer, myBuff, 0, lBufferSize)

                        ' Free previously allocated unmanaged memory.
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(pBuffer)
                    End Try

                    ' Byte order follows the field order. For example, with EcrcDiNo holding "AB",
                    ' characters 1-2 of the result are "AB" and character 3 is EcrcSsn0.
                    FunctionReturnValue = Me.ByteArrayToString(myBuff)

                Catch exception As Exception
                    ' A failure shows a message box first and then throws an ApplicationException.
                    ' The original message and stack trace survive only as text, because the
                    ' original exception is not set as the inner exception.
                    MsgBox("Error in Internal " & "AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal " & "AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try

                Return FunctionReturnValue
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. Me supplies only the size and type, so the
            ''' caller must assign the result to keep it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim FunctionReturnValue As PERPAY.D_EMP_CRED_COM.HPStruct
                Try
                    Dim lBufferSize As Integer = Marshal.SizeOf(Me)

                    ' Allocate an unmanaged buffer.
                    Dim pBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lBufferSize)))

                    ' PtrToStructure copies SizeOf(Me) bytes out of the ANSI buffer, so a shorter
                    ' str is first padded with spaces to one full record (88 characters for this
                    ' layout). The buffer is freed only after this copy, because the returned
                    ' structure holds its own managed arrays.
                    Dim output As Object = Marshal.PtrToStructure(pBuffer, Me.GetType)
                    ' If PtrToStructure gives Nothing, the result is a default HPStruct whose char
                    ' arrays are all Nothing.
                    Dim outputTmp As HPStruct = If(output IsNot Nothing, DirectCast(output, HPStruct), Nothing)

                    'Free the allocated unmanaged buffer.
                    Marshal.FreeHGlobal(pBuffer)

                    ' The unmanaged buffer has already been freed at this point; the returned
                    ' structure holds its own managed arrays.
                    FunctionReturnValue = outputTmp
                Catch exception As Exception
                    MsgBox("Error in Internal " & "FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal " & "FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try

                Return FunctionReturnValue
            End Function

            ''' <summary>
            ''' Maps each byte through Chr, so one byte gives one character and the string is as
            ''' long as the array: 88 bytes in, 88 characters out.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim FunctionReturnValue As String = ""
                Try
                    Dim lBufferSize As Integer = Marshal.SizeOf(sHPInt)

                    ' A Nothing array yields a blank record sized from sHPInt, which is 88 spaces
                    ' for the HP layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), lBufferSize)

                    Dim sb As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()

                Catch exception As Exception
                    MsgBox("Error in " & "ByteArrayToString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in " & "ByteArrayToString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so a 4-character string
            ''' becomes 8 bytes. That is twice the one-byte-per-character size of the marshalled
            ''' record image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch exception As Exception
                    MsgBox("Error in " & "StringToByteArray" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in " & "StringToByteArray" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This is the QDBI image of the same record in 104 bytes (3+9+2+8+50+4+2+2+8+8+8). It
            ''' has no EcrcSsn0 field, and the district, date, audit id, audit date and audit time
            ''' fields are wider than in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EcrcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrcDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcrcComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrcLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrcRfuFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrcAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal, copy and map sequence as HPStruct.AsString, giving one
            ''' 104-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim FunctionReturnValue As String = ""
                Try
                    Dim lBufferSize As Integer = Marshal.SizeOf(Me)

                    Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate unmanaged memory for byte array.
                    Dim pBuffer As IntPtr = Marshal.AllocHGlobal(lBufferSize)

                    ' Copy contents of structure to the allocated unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, pBuffer, True)

                        ' Copy from allocated unmanaged memory to the byte array.
                        Marshal.Copy(pBuffer, myBuff, 0, lBufferSize)

                        ' Free previously allocated unmanaged memory.
                    Finally
                        ' This releases the unmanaged block whether or not the copy succeeded.
                        Marshal.FreeHGlobal(pBuffer)
                    End Try

                    FunctionReturnValue = Me.ByteArrayToString(myBuff)

                Catch exception As Exception
                    MsgBox("Error in Internal " & "AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal " & "AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try

                Return FunctionReturnValue
            End Function

            ''' <summary>
            ''' Like HPStruct.FromString, this returns a new value instead of changing Me. The
            ''' public FromString stores the result in sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim FunctionReturnValue As PERPAY.D_EMP_CRED_COM.QDBIStruct
                Try
                    Dim lBufferSize As Integer = Marshal.SizeOf(Me)

                    ' Allocate an unmanaged buffer.
                    Dim pBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lBufferSize)))

                    ' PtrToStructure copies SizeOf(Me) bytes, so a shorter str is first padded with
                    ' spaces to one full QDBI record (104 characters). The buffer stays allocated
                    ' until this copy is done.
                    Dim output As Object = Marshal.PtrToStructure(pBuffer, Me.GetType)
                    ' Nothing from PtrToStructure becomes a default QDBIStruct with Nothing
                    ' arrays.
                    Dim outputTmp As QDBIStruct = If(output IsNot Nothing, DirectCast(output, QDBIStruct), Nothing)

                    'Free the allocated unmanaged buffer.
                    Marshal.FreeHGlobal(pBuffer)

                    FunctionReturnValue = outputTmp
                Catch exception As Exception
                    MsgBox("Error in Internal " & "FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal " & "FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                End Try

                Return FunctionReturnValue
            End Function

        End Structure

        ''' <summary>
        ''' Serializes this record. The format string is trimmed and upper-cased, so " qdbi "
        ''' selects the QDBI layout, and any other value, including an empty one, selects HP. Each
        ''' branch sets every field of its working structure before calling that structure's
        ''' AsString, so no value from an earlier record reaches the output.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim FunctionReturnValue As String = ""


            Dim lcDataFormatString As String = ""
            lcDataFormatString = Trim(UCase(DataFormatString))
            Select Case lcDataFormatString
                Case "QDBI"
                    Try
                        With sQDBIInt
                            If EcrcDiNo IsNot Nothing Then
                                ' The district is padded to three characters and passed to
                                ' InflateString with width 3 and "0" as its fill argument,
                                ' matching the three-character QDBI field. A Nothing district
                                ' passes three spaces instead.
                                .EcrcDiNo = CType(QSSHPNET.InflateString(EcrcDiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .EcrcDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' EcrcSsn goes out as a nine-character unsigned number. EcrcSsn0 has
                            ' no QDBI field and is not written.
                            .EcrcSsn = CType(QSSHPNET.VarToHPUnsignedNum(EcrcSsn, 9, 0), Char())
                            If EcrcSeqNo IsNot Nothing Then
                                ' Each text field is space-padded to its width before conversion;
                                ' for example, SeqNo "7" becomes "7 " for the two-character field.
                                .EcrcSeqNo = CType(QSSHPNET.VBStrToHPStr(EcrcSeqNo.PadRight(2), 2), Char())
                            Else
                                .EcrcSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' QDBI dates use VBDateToHPUnsignedNum to fill the eight-character
                            ' date field. The HP branch uses VBDateToCOMP instead.
                            .EcrcDate = CType(QSSHPNET.VBDateToHPUnsignedNum(EcrcDate), Char())
                            If EcrcComment IsNot Nothing Then
                                .EcrcComment = CType(QSSHPNET.VBStrToHPStr(EcrcComment.PadRight(50), 50), Char())
                            Else
                                .EcrcComment = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                            End If
                            If EcrcLine IsNot Nothing Then
                                .EcrcLine = CType(QSSHPNET.VBStrToHPStr(EcrcLine.PadRight(4), 4), Char())
                            Else
                                .EcrcLine = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If EcrcAutoLoadFlag IsNot Nothing Then
                                .EcrcAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(EcrcAutoLoadFlag.PadRight(2), 2), Char())
                            Else
                                .EcrcAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If EcrcRfuFlag1 IsNot Nothing Then
                                .EcrcRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(EcrcRfuFlag1.PadRight(2), 2), Char())
                            Else
                                .EcrcRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If EcrcAuditId IsNot Nothing Then
                                ' The audit id is eight wide here but four wide in the HP branch,
                                ' so the same id occupies different spans in the two layouts.
                                .EcrcAuditId = CType(QSSHPNET.VBStrToHPStr(EcrcAuditId.PadRight(8), 8), Char())
                            Else
                                .EcrcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .EcrcAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(EcrcAuditDate), Char())
                            ' The audit time is written as an eight-digit unsigned number with
                            ' scale 0.
                            .EcrcAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(EcrcAuditTime, 8, 0), Char())

                            ' sQDBIInt now holds all eleven fields of this record, so its AsString
                            ' yields the full 104-character line.
                            FunctionReturnValue = sQDBIInt.AsString()

                        End With
                    Catch exception As Exception
                        ' An error raised inside sQDBIInt.AsString has already shown a dialog and
                        ' is wrapped here again, so one failure shows two message boxes.
                        MsgBox("Error in " & "public AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                        Throw (New ApplicationException("Error in " & "public AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                    End Try
                ' Any format string other than QDBI, including Nothing or an unknown name, lands
                ' here and produces the HP layout.
                Case Else
                    Try
                        With sHPInt
                            If EcrcDiNo IsNot Nothing Then
                                ' The HP layout keeps the district as a plain two-character
                                ' string, without the InflateString step used for QDBI.
                                .EcrcDiNo = CType(QSSHPNET.VBStrToHPStr(EcrcDiNo.PadRight(2), 2), Char())
                            Else
                                .EcrcDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' EcrcSsn0 is a one-digit field and EcrcSsn a nine-digit field, ten
                            ' number characters in total.
                            .EcrcSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(EcrcSsn0, 1, 0), Char())
                            .EcrcSsn = CType(QSSHPNET.VarToHPUnsignedNum(EcrcSsn, 9, 0), Char())
                            If EcrcSeqNo IsNot Nothing Then
                                .EcrcSeqNo = CType(QSSHPNET.VBStrToHPStr(EcrcSeqNo.PadRight(2), 2), Char())
                            Else
                                .EcrcSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' HP dates use VBDateToCOMP, whose result fills the four-character
                            ' date field.
                            .EcrcDate = CType(QSSHPNET.VBDateToCOMP(EcrcDate), Char())
                            If EcrcComment IsNot Nothing Then
                                .EcrcComment = CType(QSSHPNET.VBStrToHPStr(EcrcComment.PadRight(50), 50), Char())
                            Else
                                .EcrcComment = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                            End If
                            If EcrcLine IsNot Nothing Then
                                .EcrcLine = CType(QSSHPNET.VBStrToHPStr(EcrcLine.PadRight(4), 4), Char())
                            Else
                                .EcrcLine = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If EcrcAutoLoadFlag IsNot Nothing Then
                                .EcrcAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(EcrcAutoLoadFlag.PadRight(2), 2), Char())
                            Else
                                .EcrcAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If EcrcRfuFlag1 IsNot Nothing Then
                                .EcrcRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(EcrcRfuFlag1.PadRight(2), 2), Char())
                            Else
                                .EcrcRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If EcrcAuditId IsNot Nothing Then
                                ' The audit id is padded to four, the HP width of this field.
                                .EcrcAuditId = CType(QSSHPNET.VBStrToHPStr(EcrcAuditId.PadRight(4), 4), Char())
                            Else
                                .EcrcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .EcrcAuditDate = CType(QSSHPNET.VBDateToCOMP(EcrcAuditDate), Char())
                            ' The audit time goes through VarToCOMP with 8 digits and scale 0 into
                            ' the four-character HP field.
                            .EcrcAuditTime = CType(QSSHPNET.VarToCOMP(EcrcAuditTime, 8, 0), Char())

                            ' sHPInt now holds all twelve fields, so its AsString yields the
                            ' 88-character HP line.
                            FunctionReturnValue = sHPInt.AsString()

                        End With
                    Catch exception As Exception
                        MsgBox("Error in " & "public AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                        Throw (New ApplicationException("Error in " & "public AsString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
                    End Try
            End Select


            Return FunctionReturnValue
        End Function


        ''' <summary>
        ''' Parses str in the named layout into a new D_EMP_CRED_COM. This instance's own fields are
        ''' not read; only its working structure field is replaced by the parsed structure. A field
        ''' missing from the chosen layout keeps its default, so a QDBI parse returns EcrcSsn0 = 0.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CRED_COM
            Dim FunctionReturnValue As D_EMP_CRED_COM
            Try
                Dim output As New D_EMP_CRED_COM
                Dim lcDataFormatString As String = ""
                lcDataFormatString = Trim(UCase(DataFormatString))
                Select Case lcDataFormatString
                    Case "QDBI"
                        ' The parsed structure replaces whatever the last AsString call left in
                        ' sQDBIInt.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The three-character QDBI district goes to DeflateString with width 2 and
                        ' "0", the HP width of this field.
                        output.EcrcDiNo = CType(QSSHPNET.DeflateString(sQDBIInt.EcrcDiNo, 2, "0", True), String)
                        ' CType of a Char array to String joins its characters, so each decoder
                        ' receives the raw fixed-width text of one field.
                        output.EcrcSsn = CType(QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.EcrcSsn, String), 0), Integer)
                        output.EcrcSeqNo = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcSeqNo, String)), String)
                        ' QDBI dates are decoded with HPUnsignedNumToVBDate, the helper paired
                        ' with VBDateToHPUnsignedNum in AsString.
                        output.EcrcDate = QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.EcrcDate, String))
                        output.EcrcComment = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcComment, String)), String)
                        output.EcrcLine = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcLine, String)), String)
                        output.EcrcAutoLoadFlag = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcAutoLoadFlag, String)), String)
                        output.EcrcRfuFlag1 = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcRfuFlag1, String)), String)
                        output.EcrcAuditId = CType(QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcrcAuditId, String)), String)
                        output.EcrcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.EcrcAuditDate, String))
                        ' The eight-digit audit time is read back as an Integer with scale 0.
                        output.EcrcAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.EcrcAuditTime, String), 0), Integer)
                    Case Else
                        ' The parsed HP structure replaces sHPInt.
                        sHPInt = sHPInt.FromString(str)

                        output.EcrcDiNo = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcDiNo, String)), String)
                        output.EcrcSsn0 = CType(QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.EcrcSsn0, String), 0), Integer)
                        output.EcrcSsn = CType(QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.EcrcSsn, String), 0), Integer)
                        output.EcrcSeqNo = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcSeqNo, String)), String)
                        ' HP dates and audit time are decoded by the COMP helpers, matching the
                        ' encoding in the HP branch of AsString.
                        output.EcrcDate = QSSHPNET.COMPToVBDate(CType(sHPInt.EcrcDate, String))
                        output.EcrcComment = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcComment, String)), String)
                        output.EcrcLine = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcLine, String)), String)
                        output.EcrcAutoLoadFlag = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcAutoLoadFlag, String)), String)
                        output.EcrcRfuFlag1 = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcRfuFlag1, String)), String)
                        output.EcrcAuditId = CType(QSSHPNET.HPStrToVBStr(CType(sHPInt.EcrcAuditId, String)), String)
                        output.EcrcAuditDate = QSSHPNET.COMPToVBDate(CType(sHPInt.EcrcAuditDate, String))
                        output.EcrcAuditTime = CType(QSSHPNET.COMPToVar(CType(sHPInt.EcrcAuditTime, String), 0), Integer)
                End Select

                ' Every path through the Try either returns here or throws, so the value returned
                ' is always the newly built record.
                Return output

            Catch exception As Exception
                ' Errors from the inner FromString or the QSSHPNET decoders arrive here wrapped
                ' once already, so they show a second dialog before being wrapped again.
                MsgBox("Error in " & "Public FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                Throw (New ApplicationException("Error in " & "Public FromString" & ".  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString))
            End Try

            Return FunctionReturnValue
        End Function

#Region "Implement Interface IMasterfileRetriever"
        ''' <summary>
        ''' obj is never read. The text returned is always that of this instance, in the layout that
        ''' DataFormatString names.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever. The parsed values are not copied
        ''' into this instance's public fields, so callers must use the returned object.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return Me.FromString(str, DataFormatString)

        End Function
#End Region

    End Structure
#End Region


End Class
