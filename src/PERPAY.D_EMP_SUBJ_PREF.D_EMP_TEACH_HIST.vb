' Converts fixed-width text records to and from D_EMP_SUBJ_PREF values in two layouts, and gives
' D_EMP_TEACH_HIST the byte sizes of those layouts. A record string is copied byte for byte
' through unmanaged memory into HPStruct (38 characters) or QDBIStruct (50 characters). Each raw
' field of that layout is then turned into a String and converted by a QSSHPNET helper into a
' member of a new D_EMP_SUBJ_PREF. The nested AsString methods run the copy the other way. The
' format name picks the layout: "QDBI", after trimming and upper-casing, selects QDBIStruct and
' any other name selects HPStruct. Decoding goes through the shared fields sHPInt and sQDBIInt,
' which keep the last parsed record, and each caught error is shown in a message box and then
' rethrown as an ApplicationException carrying the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_EMP_SUBJ_PREF
        Implements IMasterfileRetriever

#Region "Native Structure (1 Items) - for internal use only."

        ''' <summary>
        ''' HP record layout, 38 one-byte characters in field order, since a structure without a
        ''' CharSet setting marshals Char as ANSI; each SizeConst fixes one field's width, so
        ''' changing it shifts every later field and changes the size used for padding and by
        ''' GetSize.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            ''' <summary>
            ''' Ssn0 and Ssn are separate fields of 1 and 9 characters here, while the QDBI layout
            ''' has only a 9-character Ssn, so Ssn0 is filled only from this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Subject() As Char
            ''' <summary>
            ''' Rating, AuditDate and AuditTime are 2, 4 and 4 characters here, against 4, 8 and 8
            ''' in QDBIStruct, and the public FromString decodes them with the COMP helpers rather
            ''' than the unsigned-number ones.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Rating() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GrdLo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GrdHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ExcludeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Returns the record with one character per marshaled byte: the structure is written
            ''' to a temporary unmanaged block of its own size, copied into a byte array of that
            ''' size and mapped byte by byte to characters, giving 38 characters.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim exByte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim exPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)

                    Try
                        ' The block is freed in the Finally, so it is released even when
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, exPtr, True)

                        System.Runtime.InteropServices.Marshal.Copy(exPtr, exByte, 0, strSize)

                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(exPtr)
                    End Try

                    ' Assigning to the function name sets the return value; the conversion runs
                    ' only after the unmanaged block has been freed.
                    AsString = ByteArrayToString(exByte)

                Catch ex As System.Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string; Me supplies only its size and type and
            ''' is not changed, so callers must assign the returned value, as the public FromString
            ''' does.
            ''' </summary>
            Friend Function FromString(ByVal [str] As String) As HPStruct

                Dim retHPStruct As HPStruct

                Try

                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per character through the system ANSI
                    ' code page. PtrToStructure then reads the full structure size, so a shorter
                    ' input is first padded with spaces to the 38 characters of this layout.
                    Dim exPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If([str] Is Nothing, [str], [str].PadRight(strSize)))

                    ' PtrToStructure returns Object, which the assignment converts back to
                    ' HPStruct; only the first 38 bytes are read, so a 40-character input fills
                    ' all fields and drops its last 2 characters.
                    retHPStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(exPtr, Me.GetType())

                    ' Once PtrToStructure has copied the bytes into managed arrays, the ANSI copy
                    ' is no longer needed.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(exPtr)

                Catch ex As System.Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

                Return retHPStruct

            End Function

            ''' <summary>
            ''' Chr maps bytes 0 to 127 as ASCII and higher bytes through the current ANSI code
            ''' page, the same kind of conversion FromString uses when it writes the string out. A
            ''' Nothing array gives a blank record the marshaled size of sHPInt, 38 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim byteLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then

                        Return New String(CType(Space(1), Char), byteLength)

                    End If

                    Dim strBuilder As New System.Text.StringBuilder

                    For Each byt As Byte In byteArray

                        strBuilder.Append(Chr(byt))

                    Next

                    Return strBuilder.ToString()

                Catch ex As System.Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, unlike the one-byte ANSI
            ''' path of AsString and FromString; a Nothing argument makes GetBytes throw, and that
            ''' error is reported by the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()

                Try

                    Dim byteEncoder As New System.Text.UnicodeEncoding()

                    Return byteEncoder.GetBytes([str])

                Catch ex As System.Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure     'HPStruct

        ''' <summary>
        ''' QDBI record layout, 50 one-byte characters: a 3-character DiSsn, no Ssn0, a 4-character
        ''' Rating and 8-character audit fields, with the same width rules as HPStruct.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Subject() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rating() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GrdLo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GrdHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ExcludeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same byte-for-byte conversion as HPStruct.AsString, producing 50 characters.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim exByte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim exPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, exPtr, True)

                        System.Runtime.InteropServices.Marshal.Copy(exPtr, exByte, 0, strSize)

                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(exPtr)
                    End Try

                    AsString = ByteArrayToString(exByte)

                Catch ex As System.Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString for the 50-character layout; a 60-character
            ''' input keeps its first 50 characters and a shorter one is padded with spaces.
            ''' </summary>
            Friend Function FromString(ByVal [str] As String) As QDBIStruct

                Dim retHPStruct As QDBIStruct

                Try

                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' PtrToStructure reads the full structure size from the ANSI copy, so a
                    ' shorter input is first padded with spaces to the 50 characters of this
                    ' layout.
                    Dim exPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If([str] Is Nothing, [str], [str].PadRight(strSize)))

                    retHPStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(exPtr, Me.GetType())

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(exPtr)

                Catch ex As System.Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

                Return retHPStruct

            End Function

            ''' <summary>
            ''' A Nothing array gives a blank record the marshaled size of sQDBIInt, 50 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim byteLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then

                        Return New String(CType(Space(1), Char), byteLength)

                    End If

                    Dim strBuilder As New System.Text.StringBuilder

                    For Each byt As Byte In byteArray

                        strBuilder.Append(Chr(byt))

                    Next

                    Return strBuilder.ToString()

                Catch ex As System.Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, not the one-byte ANSI form
            ''' the record strings use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()

                Try

                    Dim byteEncoder As New System.Text.UnicodeEncoding()

                    Return byteEncoder.GetBytes([str])

                Catch ex As System.Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure     'QDBIStruct

#End Region

        ''' <summary>
        ''' Decodes a record string into a new D_EMP_SUBJ_PREF and leaves Me unchanged. The raw
        ''' fields are first parsed into the shared sQDBIInt or sHPInt, then each character array is
        ''' turned into a String and passed to the QSSHPNET helper for that member's type.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_SUBJ_PREF

            Dim retVar As D_EMP_SUBJ_PREF

            Try

                ' Members that a branch does not set keep the values this constructor gives them;
                ' in the QDBI branch that includes Ssn0.
                Dim myData As New D_EMP_SUBJ_PREF(Nothing)

                ' Trimming and upper-casing make " qdbi " select the QDBI branch, and any other
                ' name, including an empty one, falls to the HP layout.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' The shared field is overwritten on every call and keeps the last decoded
                        ' QDBI record afterwards.
                        sQDBIInt = sQDBIInt.FromString(str)

                        myData.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        myData.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        myData.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        myData.Subject = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Subject))
                        myData.Rating = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Rating), 0)
                        myData.GrdLo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GrdLo))
                        myData.GrdHi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GrdHi))
                        myData.ExcludeFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExcludeFlag))
                        myData.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                        myData.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' In this branch the audit date and time go through the unsigned-number
                        ' helpers, while the HP branch uses the COMP helpers for the same members.
                        myData.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        myData.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    Case Else   ' also for "QSSI"

                        ' Overwrites the shared HP scratch record, which keeps the last decoded HP
                        ' record afterwards.
                        sHPInt = sHPInt.FromString(str)

                        myData.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        myData.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                        myData.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        myData.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        myData.Subject = QSSHPNET.HPStrToVBStr(New String(sHPInt.Subject))
                        ' Rating, AuditDate and AuditTime are read from the narrower 2- and
                        ' 4-character HP fields through the COMP helpers.
                        myData.Rating = QSSHPNET.COMPToVar(New String(sHPInt.Rating), 0)
                        myData.GrdLo = QSSHPNET.HPStrToVBStr(New String(sHPInt.GrdLo))
                        myData.GrdHi = QSSHPNET.HPStrToVBStr(New String(sHPInt.GrdHi))
                        myData.ExcludeFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ExcludeFlag))
                        myData.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                        myData.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        myData.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        myData.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select

                retVar = myData

            Catch ex As System.Exception

                ' An error raised inside a nested FromString has already shown its own message
                ' box, so the user sees two boxes, and the message rethrown here wraps the inner
                ' one.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

            End Try

            Return retVar

        End Function

        ''' <summary>
        ''' The obj argument is not used; Me is serialized through AsString with the same format
        ''' name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the decoded record boxed as the interface; Me is unchanged, so callers must keep
        ''' the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal [str] As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str:=[str], DataFormatString:=DataFormatString)

        End Function

    End Structure
    Partial Public Structure D_EMP_TEACH_HIST
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are left for callers to use; inside this structure only the
        ''' constructor touches them, creating Tag and ExtraData, and nothing here sets IsDirty.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The argument is ignored; the default value of a structure leaves Tag and ExtraData as
        ''' Nothing, so code that uses ExtraData needs an instance made through this constructor.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New System.Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled length of one record in the chosen format, 50 for QDBI and 38 for
        ''' any other name. The value is computed from the layout, so it follows any change to a
        ''' SizeConst.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            Dim retVar As Integer

            ' The format is trimmed and case-folded first, as FromString does, so "qdbi" also
            ' returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try

                    ' Marshal.SizeOf here depends only on the structure's layout, not on the
                    ' current field values.
                    retVar = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch ex As System.Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            Else   ' also for "MPE"

                Try

                    ' Any name other than QDBI, whether empty or unknown, gets the HP size.
                    retVar = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch ex As System.Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End If

            Return retVar

        End Function

        ''' <summary>
        ''' Fields declared with Dim in a structure are public. These differ from the members of
        ''' D_EMP_SUBJ_PREF, adding YrsExp, DateStamp and Site, and no conversion code in this
        ''' structure fills them.
        ''' </summary>
        Dim DiSsn As String
        Dim Ssn0 As Integer
        Dim Ssn As Integer
        Dim Dist As String
        Dim Subject As String
        Dim YrsExp As String
        Dim DateStamp As Date
        Dim Site As String
        Dim GradeLo As String
        Dim GradeHi As String
        Dim AuditId As String
        Dim AuditDate As Date
        Dim AuditTime As Integer

        ''' <summary>
        ''' Shared instances of the two layouts. GetSize measures them, and their contents do not
        ''' affect its result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

    End Structure     'D_EMP_TEACH_HIST

End Class
