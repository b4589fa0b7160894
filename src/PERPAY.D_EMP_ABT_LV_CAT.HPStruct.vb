' Turns a fixed-width text record into a D_EMP_ABT_LV_CAT value and exposes that conversion
' through the IMasterfileRetriever interface. Two private layouts describe the raw record:
' HPStruct for the default format and QDBIStruct for the "QDBI" format. Each layout copies the
' string into unmanaged memory and lets the marshaller slice it into fixed-size character fields.
' The public FromString picks a layout from the format name and parses the string into sHPInt or
' sQDBIInt. It then converts each raw field into a typed member of a new structure through the
' QSSNETBase.QSSHPNET helpers. StringToObject and ObjectToString are the interface entry points,
' routing to FromString and AsString.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_EMP_ABT_LV_CAT

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Raw default-format record. Each Char array is one fixed-width slice of the record, taken
        ''' in declaration order, and its SizeConst is the slice width. The widths add to 124
        ''' characters, so reordering or resizing any field shifts every field after it and changes
        ''' the width that FromString pads to.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalcSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EalcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcDiSsn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalcSsn01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EalcSsn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLg2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcDiSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalcSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EalcSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLgNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLgCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcCategory() As Char
            ''' <summary>
            ''' Dates, balances and audit fields are four characters wide here, against eight in
            ''' QDBIStruct, and the public FromString decodes them with the COMP helpers rather than
            ''' the ones used for QDBI.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcLgStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcLgEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcBalance_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EalcAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLg3() As Char

            'Here we convert from the structure to its string representation with no extra
            'bytes for the Basic string header so we can use this string to populate our 
            'c or c++ structure
            Friend Function AsString() As String
                ' The structure is marshalled into a block of exactly Marshal.SizeOf bytes, copied
                ' back into a managed byte array and turned into one character per byte, so the
                ' result is as wide as the layout.
                Try
                    Dim numSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(numSize)
                    Try
                        ' StructureToPtr writes each Char array out as its fixed-width slice, in
                        ' the same order FromString reads them back.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, numSize)
                    Finally
                        ' The Finally frees the unmanaged block even when the marshal or copy step
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every catch in this file shows a message box and then throws a new
                    ' ApplicationException. That exception carries only the text of the caught
                    ' exception's message and stack trace, not the exception itself, so callers
                    ' cannot catch the first exception's type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Me is used only for its size and type. The parsed record is returned as a new value,
            ''' and the public FromString stores it in sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim numSize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads Marshal.SizeOf bytes from this ANSI copy, so a shorter
                    ' str is first padded with spaces to the length of the layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numSize)))
                    ' PtrToStructure fills the fields from the padded ANSI bytes in declaration
                    ' order, so a longer string contributes only its first Marshal.SizeOf
                    ' characters. For example, a 10-character input becomes those 10 characters
                    ' plus 114 spaces before it is split.
                    Dim x As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The ANSI copy can be freed here because PtrToStructure has already copied
                    ' its contents into the new structure's arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return x
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Builds the text AsString returns, one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim resString As StringBuilder
                Dim intcount As Integer

                Try
                    ' The fallback width comes from sHPInt's layout. For a Nothing array the
                    ' result is that many spaces rather than an empty string.
                    intcount = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Under Option Strict Off, the one-character string from Space(1) converts
                        ' to a single space Char, which is then repeated intcount times.
                        ByteArrayToString = New String(Space(1), intcount)
                        Exit Function
                    End If
                    resString = New StringBuilder
                    ' Each byte is mapped with Chr, so the string length always equals the byte
                    ' count.
                    For Each Char_ As Byte In byteArray
                        resString.Append(Chr(Char_))
                    Next Char_
                    ByteArrayToString = resString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character in UTF-16 little-endian order, unlike
            ''' the one byte per character that AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Raw QDBI-format record with fewer fields than HPStruct. EalcDiSsn is three
            ''' characters, there are no repeated ssn or Lg groups, and each date, balance and audit
            ''' field is eight characters. The widths add to 152 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EalcDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EalcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalcLgCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcCategory() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcLgStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcLgEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcBalance_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalcAuditTime() As Char

            'Here we convert from the structure to its string representation with no extra
            'bytes for the Basic string header so we can use this string to populate our 
            'c or c++ structure
            Friend Function AsString() As String

                ' Uses the same marshal-and-copy steps as HPStruct.AsString, producing one
                ' character per byte of this 152-wide layout.
                Try

                    Dim numSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(numSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, numSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The byte array always has Marshal.SizeOf entries here, so the result is
                    ' exactly as wide as the layout.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim numSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to Marshal.SizeOf lets a short QDBI string still fill every field. A
                    ' Nothing string is passed on unpadded.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numSize)))
                    Dim x As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)

                    Return x
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                        & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Builds a new D_EMP_ABT_LV_CAT from one raw record string, with DataFormatString choosing
        ''' the layout. The raw record is parsed into sQDBIInt or sHPInt, so that field holds the
        ''' last record read. Each raw field is then converted into a typed member of rtn.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_ABT_LV_CAT
            Try

                ' rtn starts from the constructor's values, which remain for any member a branch
                ' does not assign.
                Dim rtn As New D_EMP_ABT_LV_CAT(Nothing)

                ' Matching ignores case and surrounding blanks, so " qdbi " selects the QDBI
                ' layout. Any other value, including an empty or Nothing string, falls to the
                ' default layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The internal FromString returns a fresh parsed record, which replaces
                        ' sQDBIInt before its fields are read below.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With rtn

                            ' EalcDiSsn is read here with DeflateString and the arguments 2, "0"
                            ' and True, while the default branch reads the same member with
                            ' HPStrToVBStr.
                            .EalcDiSsn = QSSNETBase.QSSHPNET.DeflateString(sQDBIInt.EalcDiSsn, 2, "0", True)
                            .EalcSsn = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.EalcSsn, 0))
                            .EalcLg = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcLg)
                            .EalcCat = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcCat)
                            ' The QDBI record holds a single EalcDiSsn and EalcSsn. So EalcDiSsn1,
                            ' EalcDiSsn2 and EalcDiNo all come from that one EalcDiSsn, EalcSsn1
                            ' and EalcSsn2 from that one EalcSsn, and EalcLgNo from EalcLg.
                            ' EalcSsn0, EalcSsn01, EalcSsn02, EalcLg2 and EalcLg3 are not set in
                            ' this branch.
                            .EalcDiSsn1 = QSSNETBase.QSSHPNET.DeflateString(sQDBIInt.EalcDiSsn, 2, "0", True)
                            .EalcSsn1 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.EalcSsn, 0))
                            .EalcDiSsn2 = QSSNETBase.QSSHPNET.DeflateString(sQDBIInt.EalcDiSsn, 2, "0", True)
                            .EalcSsn2 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.EalcSsn, 0))
                            .EalcDiNo = QSSNETBase.QSSHPNET.DeflateString(sQDBIInt.EalcDiSsn, 2, "0", True)
                            .EalcLgNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcLg)
                            .EalcLgCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcLgCode)
                            .EalcCategory = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcCategory)
                            ' The eight-character QDBI dates go through HPUnsignedNumToVBDate,
                            ' whereas the four-character default-format dates use COMPToVBDate.
                            .EalcLgStartDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EalcLgStartDate)
                            .EalcLgEndDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EalcLgEndDate)
                            ' Raw balances _1 to _10 map to EalcBalance indices 0 to 9, each read
                            ' with QDBISignedNumToVar and a second argument of 2.
                            .EalcBalance(0) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_1, 2)
                            .EalcBalance(1) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_2, 2)
                            .EalcBalance(2) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_3, 2)
                            .EalcBalance(3) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_4, 2)
                            .EalcBalance(4) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_5, 2)
                            .EalcBalance(5) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_6, 2)
                            .EalcBalance(6) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_7, 2)
                            .EalcBalance(7) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_8, 2)
                            .EalcBalance(8) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_9, 2)
                            .EalcBalance(9) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.EalcBalance_10, 2)
                            .EalcAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.EalcAuditId)
                            .EalcAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EalcAuditDate)
                            ' CInt throws an OverflowException if the decoded time is outside
                            ' Integer range, and the catch below rewraps it as an
                            ' ApplicationException.
                            .EalcAuditTime = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.EalcAuditTime, 0))

                        End With
                    ' Default layout: every HPStruct field has its own target member, including
                    ' EalcSsn0, EalcSsn01, EalcSsn02, EalcLg2 and EalcLg3, which the QDBI branch
                    ' leaves untouched.
                    Case Else
                        ' Replaces sHPInt with the record parsed from str before any field is
                        ' converted.
                        sHPInt = sHPInt.FromString(str)
                        With rtn
                            ' Text fields go through HPStrToVBStr. Numeric fields go through
                            ' HPUnsignedNumToVar with a second argument of 0 and are narrowed with
                            ' CInt, which throws on overflow.
                            .EalcDiSsn = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcDiSsn)
                            .EalcSsn0 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn0, 0))
                            .EalcSsn = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn, 0))
                            .EalcLg = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcLg)
                            .EalcCat = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcCat)
                            .EalcDiSsn1 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcDiSsn1)
                            .EalcSsn01 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn01, 0))
                            .EalcSsn1 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn1, 0))
                            .EalcLg2 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcLg2)
                            .EalcDiSsn2 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcDiSsn2)
                            .EalcSsn02 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn02, 0))
                            .EalcSsn2 = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.EalcSsn2, 0))
                            .EalcDiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcDiNo)
                            .EalcLgNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcLgNo)
                            .EalcLgCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcLgCode)
                            .EalcCategory = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcCategory)
                            .EalcLgStartDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EalcLgStartDate)
                            .EalcLgEndDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EalcLgEndDate)
                            ' Each four-character balance is read with COMP3ToVar using the
                            ' arguments 5 and 2, and CDbl converts the result to Double before it
                            ' is stored.
                            .EalcBalance(0) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_1, 5, 2))
                            .EalcBalance(1) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_2, 5, 2))
                            .EalcBalance(2) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_3, 5, 2))
                            .EalcBalance(3) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_4, 5, 2))
                            .EalcBalance(4) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_5, 5, 2))
                            .EalcBalance(5) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_6, 5, 2))
                            .EalcBalance(6) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_7, 5, 2))
                            .EalcBalance(7) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_8, 5, 2))
                            .EalcBalance(8) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_9, 5, 2))
                            .EalcBalance(9) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.EalcBalance_10, 5, 2))
                            .EalcAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcAuditId)
                            .EalcAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EalcAuditDate)
                            ' Audit time uses COMPToVar here, whereas the QDBI branch uses
                            ' HPUnsignedNumToVar.
                            .EalcAuditTime = CInt(QSSNETBase.QSSHPNET.COMPToVar(sHPInt.EalcAuditTime, 0))
                            .EalcLg3 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.EalcLg3)
                        End With
                End Select

                ' Only rtn carries the converted values; the raw record remains in sHPInt or
                ' sQDBIInt.
                Return rtn

            Catch ex As Exception
                ' A failure inside sHPInt.FromString or sQDBIInt.FromString has already shown its
                ' own message box and been rewrapped. It arrives here as an ApplicationException,
                ' shows a second box, and is wrapped again around the first wrapper's text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                    & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  " _
                    & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not used. The text comes from this value's AsString for the given
        ''' format.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new structure from FromString as the interface type. The only other effect
        ''' is that sHPInt or sQDBIInt now holds the raw record.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
