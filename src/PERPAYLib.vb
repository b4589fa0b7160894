Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure BENEFIT_DEF
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Converts the marshaled bytes of an HP record to a string. A Nothing array gives a
            ''' blank record as long as the HP layout. Otherwise the result has one character per
            ''' byte, so its length is the array's length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As System.Byte()) As String
                Try
                    ' Marshal.SizeOf reads only the layout of the type, not the field contents.
                    ' The shared default instance is enough here, even though its arrays are
                    ' Nothing. The size is used only for the blank record below.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    'return empty string
                    If byteArray Is Nothing Then
                        ' With Option Strict Off, the one-space string from Space(1) is narrowed
                        ' to its first Char. The result is `size` spaces, a blank record of the
                        ' stored length rather than an empty string.
                        Return New String(Space(1), size)
                    End If

                    'regular handling
                    Dim buffer As New System.Text.StringBuilder()
                    Dim currentByte As Byte
                    For Each currentByte In byteArray
                        ' Chr maps each byte to exactly one character. This keeps every field at
                        ' the same character offset as its byte offset, which the fixed-width
                        ' layout depends on.
                        buffer.Append(Chr(currentByte))
                    Next
                    Return buffer.ToString()
                Catch ex As System.Exception
                    ' The message box appears before the exception is thrown, so the caller gets
                    ' the exception only after the box is dismissed. The new ApplicationException
                    ' carries the original message and stack trace as text only; the original
                    ' exception is not attached as InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character (UTF-16, little-endian). A
            ''' 3-character string gives 6 bytes, so this output is twice as long as the
            ''' one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As System.Byte()
                Try
                    Return New Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout. Each field is a fixed-length character array, and the declaration
        ''' order is the order in the record. Moving, adding or resizing a field shifts every later
        ''' field and changes the stored size. The widths add up to 421 characters: 3 + 2 + 8, then
        ''' 24 debit and 24 credit fields of 8 each (384), then 3 audit fields of 8 each (24).
        ''' </summary>
        Private Structure QDBIStruct
            'UPGRADE_WARNING: Arrays in structure DiNo may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3) _
            > Friend DiNo() As Char
            'UPGRADE_WARNING: Arrays in structure RecType may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2) _
            > Friend RecType() As Char
            'UPGRADE_WARNING: Arrays in structure No may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend No() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb1 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb1() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo1 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo1() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb2 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb2() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo2 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo2() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb3 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb3() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo3 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo3() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb4 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb4() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo4 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo4() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb5 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb5() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo5 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo5() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb6 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb6() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo6 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo6() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb7 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb7() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo7 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo7() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb8 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb8() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo8 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo8() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb9 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb9() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo9 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo9() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb10 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb10() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo10 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo10() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb11 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb11() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo11 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo11() As Char
            'UPGRADE_WARNING: Arrays in structure DrOb12 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrOb12() As Char
            'UPGRADE_WARNING: Arrays in structure DrSo12 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend DrSo12() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb1 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb1() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo1 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo1() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb2 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb2() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo2 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0423BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo2() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb3 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb3() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo3 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0673BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo3() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb4 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb4() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo4 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0323BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo4() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb5 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb5() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo5 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0053BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo5() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb6 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb6() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo6 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0063BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo6() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb7 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb7() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo7 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0073BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo7() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb8 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb8() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo8 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo8() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb9 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4192-BFFD-8EC8A0023BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb9() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo9 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4A92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo9() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb10 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4B92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb10() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo10 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4C92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo10() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb11 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4D92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb11() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo11 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4E92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo11() As Char
            'UPGRADE_WARNING: Arrays in structure CrOb12 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4F92-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrOb12() As Char
            'UPGRADE_WARNING: Arrays in structure CrSo12 may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-5092-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend CrSo12() As Char
            'UPGRADE_WARNING: Arrays in structure AuditId may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-5192-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend AuditId() As Char
            'UPGRADE_WARNING: Arrays in structure AuditDate may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-5292-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend AuditDate() As Char
            'UPGRADE_WARNING: Arrays in structure AuditTime may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-5392-BFFD-8EC8A00A3BBA"'
            < _
            Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8) _
            > Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this record and returns it as a string with one character per byte, in
            ''' field order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized from the same layout as `size`, so the copy below fills
                    ' it exactly.
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    ' StructureToPtr writes the fields into unmanaged memory in their declared
                    ' order, each at its SizeConst width.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        Runtime.InteropServices.Marshal.Copy(p, byteArray, 0, size)
                        ' The unmanaged block can be freed here because byteArray already holds its
                        ' own copy of the bytes.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try

                    AsString = ByteArrayToString(byteArray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a record from a string laid out as AsString produces it. The result is a new
            ''' value and Me is left unchanged, so callers must use the returned record. A string
            ''' shorter than the record is first padded with spaces, because the full layout size
            ''' is read from its buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes with a terminating zero byte. Under a
                    ' single-byte code page, a 421-character string becomes 422 bytes, of which
                    ' the first 421 are read.
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' PtrToStructure reads the record's full layout size starting at p and splits
                    ' it into the fixed-width fields.
                    Dim [structure] As Object = Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType())
                    ' For a Nothing string the pointer is zero, and PtrToStructure returns
                    ' Nothing. The caller then gets a default QDBIStruct whose arrays are all
                    ' Nothing, not a record of spaces.
                    Dim result As QDBIStruct = If([structure] Is Nothing, New QDBIStruct, CType([structure], QDBIStruct))
                    ' Freeing is done only after PtrToStructure has copied the bytes into managed
                    ' arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    FromString = result

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same conversion as in HPStruct, but the blank record for a Nothing array takes its
            ''' length from the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As System.Byte()) As String
                Try
                    ' Only the layout is measured here; the contents of sQDBIInt are never read.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    'return empty string
                    If byteArray Is Nothing Then
                        ' The one-space string narrows to a single Char, so this is `size` spaces,
                        ' with the length taken from the QDBI layout.
                        Return New String(Space(1), size)
                    End If

                    'regular handling
                    Dim buffer As New System.Text.StringBuilder()
                    Dim currentByte As Byte
                    For Each currentByte In byteArray
                        ' One character per byte, so offsets in the string match offsets in the
                        ' marshaled record.
                        buffer.Append(Chr(currentByte))
                    Next
                    Return buffer.ToString()

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Two bytes per character (UTF-16). This is not the format that FromString expects,
            ''' which is one character per byte.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As System.Byte()
                Try
                    Return New Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


    End Structure

    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are Nothing in any DISTRICT not built with the String constructor,
        ''' because a default structure value has only null references.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this structure sets or reads IsDirty; its meaning is kept by the callers.
        ''' </summary>
        Public IsDirty As Boolean

        '     undoc'd field

        ''' <summary>
        ''' Default instances kept only so Marshal.SizeOf has a value to measure. The size depends
        ''' on the layout alone, so these values never need filling in.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The parameter is never read. A structure cannot declare a parameterless Sub New, so this
        ''' overload is the one that creates Tag and ExtraData. New DISTRICT() or a plain Dim leaves
        ''' both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the stored record size in bytes for the given file format. The value is trimmed
        ''' and upper-cased, and then only "QDBI" selects the QDBI layout. Any other value,
        ''' including Nothing or an empty string, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size comes from the field SizeConst values and their order, so any
                    ' change to the QDBI layout changes the value returned here.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the fallback for every format string other than "QDBI".
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
