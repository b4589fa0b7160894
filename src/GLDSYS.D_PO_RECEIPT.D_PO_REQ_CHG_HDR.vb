Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.runtime.InteropServices
Imports System.Text
Imports System.Math
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure D_PO_RECEIPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region " File Data Variables "
        ' Description: Receipts
        ' Path(s):    
        Public RefDist As String                 'Ref Fund
        Public RefYear As String                 'Fiscal year
        Public RqNo As String                    'Requisition to which this receipt will be applied
        Public LineNo As String                  'Line number of the receipt
        Public PoNo As String                    'Purchase order number to which this receipt will be applied
        Public QtyRcvd As Double                 'Quantity of items received
        Public DateRcvd As Date                  'Date received
        Public Status As String                  '00=Processed
        Public FaNo As String                    'Ref "P_VE_MSTR", Field "VeCoNo"
        Public SkNo As String                    'Ref AC(Loc)
        Public SkFlag As String                  'Ref "D_AC_MSTR", Field "SkFlag"
        Public Desc As String                    'Desc 30 Chas for vender, or description for special items
        Public OrigAuditDate As Date             'Original Audit Date when posted
        Public OrigAuditTime As Integer          'Original Audit Time when posted
        Public OrigAuditId As String             'Original Audit ID when posted
        Public OrigQty As Double                 'Original quantity received
        Public ParmData As String                ''99 - Pre CIARs; 01 - listing code; 02 - unit code; 03 - checker
        Public AuditDate As Date                 'Date of last activity
        Public AuditTime As Integer              'Time of last activity
        Public AuditId As String                 'Id number of last program
        Public IdNo As String                    '18 char Q**** record ID (not used in current version of s_10/0)
#End Region

        Public Function FromString(str As String, DataFormatString As String) As GLDSYS.D_PO_RECEIPT
            Try
                Dim ret As New D_PO_RECEIPT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    ' The input is trimmed and uppercased before this compare, as in AsString, so
                    ' " qdbi" takes this branch too. Every other value, including a misspelled or
                    ' empty one, falls to the MPE branch.
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' RefDist is 3 characters in QDBI and 2 in MPE. Only this branch passes it
                        ' through DeflateString with 2 and "0" instead of the plain string
                        ' conversion.
                        ret.RefDist = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        ' RefYear is 4 characters in QDBI and 2 in MPE, and only this branch
                        ' converts it with QDBIYearToVBStr.
                        ret.RefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        ret.RqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RqNo)
                        ret.LineNo = QSSHPNET.HPStrToVBStr(sQDBIInt.LineNo)
                        ret.PoNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PoNo)
                        ' Quantities pass 2 and audit times pass 0 to the numeric converters in
                        ' both branches. Keep those arguments the same in both branches, or the
                        ' same value would read back differently depending on the layout. With
                        ' Option Strict Off the result becomes a Double implicitly here, where the
                        ' MPE branch uses CDbl.
                        ret.QtyRcvd = QSSHPNET.QDBISignedNumToVar(sQDBIInt.QtyRcvd, 2)
                        ' Dates and audit times are 8 characters in QDBI and 4 in MPE, and they go
                        ' through different converters. Changing a width in either layout means
                        ' checking the matching converter here.
                        ret.DateRcvd = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateRcvd)
                        ret.Status = QSSHPNET.HPStrToVBStr(sQDBIInt.Status)
                        ret.FaNo = QSSHPNET.HPStrToVBStr(sQDBIInt.FaNo)
                        ret.SkNo = QSSHPNET.HPStrToVBStr(sQDBIInt.SkNo)
                        ret.SkFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SkFlag)
                        ret.Desc = QSSHPNET.HPStrToVBStr(sQDBIInt.Desc)
                        ret.OrigAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.OrigAuditDate)
                        ret.OrigAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.OrigAuditTime, 0))
                        ret.OrigAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.OrigAuditId)
                        ret.OrigQty = QSSHPNET.QDBISignedNumToVar(sQDBIInt.OrigQty, 2)
                        ret.ParmData = QSSHPNET.HPStrToVBStr(sQDBIInt.ParmData)
                        ret.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ret.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ret.IdNo = QSSHPNET.HPStrToVBStr(sQDBIInt.IdNo)
                    Case Else  'MPE format
                        ' The MPE layout has no IdNo field, so this branch never sets ret.IdNo.
                        sHPInt = sHPInt.FromString(str)
                        ret.RefDist = QSSHPNET.HPStrToVBStr(sHPInt.RefDist)
                        ret.RefYear = QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                        ret.RqNo = QSSHPNET.HPStrToVBStr(sHPInt.RqNo)
                        ret.LineNo = QSSHPNET.HPStrToVBStr(sHPInt.LineNo)
                        ret.PoNo = QSSHPNET.HPStrToVBStr(sHPInt.PoNo)
                        ret.QtyRcvd = CDbl(QSSHPNET.HPUnsignedNumToVar(sHPInt.QtyRcvd, 2))
                        ret.DateRcvd = QSSHPNET.COMPToVBDate(sHPInt.DateRcvd)
                        ret.Status = QSSHPNET.HPStrToVBStr(sHPInt.Status)
                        ret.FaNo = QSSHPNET.HPStrToVBStr(sHPInt.FaNo)
                        ret.SkNo = QSSHPNET.HPStrToVBStr(sHPInt.SkNo)
                        ret.SkFlag = QSSHPNET.HPStrToVBStr(sHPInt.SkFlag)
                        ret.Desc = QSSHPNET.HPStrToVBStr(sHPInt.Desc)
                        ret.OrigAuditDate = QSSHPNET.COMPToVBDate(sHPInt.OrigAuditDate)
                        ret.OrigAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.OrigAuditTime, 0))
                        ret.OrigAuditId = QSSHPNET.HPStrToVBStr(sHPInt.OrigAuditId)
                        ret.OrigQty = CDbl(QSSHPNET.HPUnsignedNumToVar(sHPInt.OrigQty, 2))
                        ret.ParmData = QSSHPNET.HPStrToVBStr(sHPInt.ParmData)
                        ret.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        ret.AuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.AuditTime, 0))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                End Select
                FromString = ret
            Catch excpt As Exception
                ' MsgBox shows a modal dialog, so the exception is raised only after the user
                ' dismisses it. The ApplicationException carries the original message and stack
                ' trace as text only, and the original exception is not attached as its inner
                ' exception.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read, and the text always comes from this instance.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is a new receipt built by FromString, and the fields of this instance are not
        ''' changed.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        '''''''''''''''''''''''''''''''''''''''
        '''''' MPE ENCAPSULATED STRUCTURE ''''''
        '''''''''''''''''''''''''''''''''''''''
        Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshalled in declaration order at their SizeConst widths, so this order
            ''' is the record layout. The widths add up to 116. Moving, adding or resizing a field
            ''' shifts every field after it and changes the record length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char     'Ref Fund
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char     'Fiscal year
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RqNo() As Char        'Requisition to which this receipt will be applied
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char      'Line number of the receipt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char        'Purchase order number to which this receipt will be applied
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend QtyRcvd() As Char     'Quantity of items received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateRcvd() As Char    'Date received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char      '00=Processed
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FaNo() As Char       'Ref "P_VE_MSTR", Field "VeCoNo"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char        'Ref AC(Loc)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkFlag() As Char      'Ref "D_AC_MSTR", Field "SkFlag"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char       'Desc 30 Chas for vender, or description for special items
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OrigAuditDate() As Char     'Original Audit Date when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OrigAuditTime() As Char     'Original Audit Time when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OrigAuditId() As Char       'Original Audit ID when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigQty() As Char     'Original quantity received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ParmData() As Char    ''99 - Pre CIARs; 01 - listing code; 02 - unit code; 03 - checker
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char   'Date of last activity
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char   'Time of last activity
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char     'Id number of last program

            '   Function to format the structure so the program manipulates it in an object format instead of bytes.
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer
                    Dim aBuf() As Byte
                    Dim ptr As IntPtr

                    iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer is sized to the marshalled record, 116 bytes. That fixes the
                    ' length of the string AsString returns.
                    ReDim aBuf(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, aBuf, 0, iLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = GLDSYS.D_PO_RECEIPT.HPStruct.ByteArrayToString(aBuf)
                Catch excpt As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is used only for its size and type. Because of that, calling this on the shared
            ''' field does not need that field to hold data, and the parsed result is returned as a
            ''' new value.
            ''' </summary>
            Friend Function FromString(str As String) As GLDSYS.D_PO_RECEIPT.HPStruct
                Try
                    Dim iLen As Integer
                    Dim ptr As IntPtr
                    Dim tmp As GLDSYS.D_PO_RECEIPT.HPStruct

                    iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi turns each character into one byte of the system ANSI
                    ' code page. Under a single-byte code page this is what lines characters up
                    ' with the byte offsets of the layout.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' A str shorter than one full record, 116 characters here, is first padded
                    ' with spaces. PtrToStructure reads SizeOf(Me) bytes from a buffer as long as
                    ' the padded str plus its terminator, and characters past 116 are ignored.
                    tmp = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), D_PO_RECEIPT.HPStruct)
                    ' If there are any strings (or arrays) in the structure data
                    ' they would need to be copied between tmp and Me at this point.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = tmp
                Catch excpt As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            '   Two functions to convert an array of Byte values to and from
            '   a string.  If the structure contains strings or arrays
            '   they will need special processing as seen in the functions
            '   below.
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim Res As String

                Try
                    Dim u As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' Check for byteArray equal to Nothing and handle differently        
                    If byteArray Is Nothing Then
                        ' Nothing yields a blank record of full length, so callers still get a
                        ' fixed-width string.
                        ByteArrayToString = New String(CChar(Space(1)), u)
                        Exit Function
                    End If

                    Dim X As Byte
                    Res = ""
                    ' Each byte becomes exactly one character, so the result is as long as the
                    ' marshalled record. Chr maps bytes 128 to 255 through the current code page.
                    For Each X In byteArray
                        Res = Res & Chr(X).ToString
                    Next X
                    ByteArrayToString = Res
                Catch excpt As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch excpt As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function
        End Structure

        '''''''''''''''''''''''''''''''''''''''''''''
        '''''' QDBI ENCAPSULATED STRUCTURE ''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''
        Private Structure QDBIStruct
            ''' <summary>
            ''' Same rule as the MPE layout. These widths add up to 167, and IdNo is the last 18
            ''' characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char     'Ref Fund
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char     'Fiscal year
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RqNo() As Char        'Requisition to which this receipt will be applied
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char      'Line number of the receipt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char        'Purchase order number to which this receipt will be applied
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend QtyRcvd() As Char     'Quantity of items received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateRcvd() As Char    'Date received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char      '00=Processed
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FaNo() As Char       'Ref "P_VE_MSTR", Field "VeCoNo"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char        'Ref AC(Loc)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkFlag() As Char      'Ref "D_AC_MSTR", Field "SkFlag"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char       'Desc 30 Chas for vender, or description for special items
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigAuditDate() As Char     'Original Audit Date when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigAuditTime() As Char     'Original Audit Time when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigAuditId() As Char       'Original Audit ID when posted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend OrigQty() As Char     'Original quantity received
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ParmData() As Char    ''99 - Pre CIARs; 01 - listing code; 02 - unit code; 03 - checker
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char   'Date of last activity
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char   'Time of last activity
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char     'Id number of last program
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend IdNo() As Char     '18 char Q**** record ID (not used in current version of s_10/0)

            '   Function to format the structure so the program manipulates it in an object format instead of bytes.
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer
                    Dim aBuf() As Byte
                    Dim ptr As IntPtr

                    iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer is sized to the marshalled record, 167 bytes. That fixes the
                    ' length of the string AsString returns.
                    ReDim aBuf(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, aBuf, 0, iLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = GLDSYS.D_PO_RECEIPT.QDBIStruct.ByteArrayToString(aBuf)
                Catch excpt As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As GLDSYS.D_PO_RECEIPT.QDBIStruct
                Try
                    Dim iLen As Integer
                    Dim ptr As IntPtr
                    Dim tmp As GLDSYS.D_PO_RECEIPT.QDBIStruct

                    iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' Same rule as the MPE layout, with a record length of 167 characters.
                    tmp = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), D_PO_RECEIPT.QDBIStruct)
                    ' If there are any strings (or arrays) in the structure data
                    ' they would need to be copied between tmp and Me at this point.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = tmp
                Catch excpt As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            '   Two functions to convert an array of Byte values to and from
            '   a string.  If the structure contains strings or arrays
            '   they will need special processing as seen in the functions
            '   below.
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim Res As String

                Try
                    Dim u As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    ' Check for byteArray equal to Nothing and handle differently        
                    If byteArray Is Nothing Then
                        ' Nothing yields a blank record of the full QDBI length, 167 spaces.
                        ByteArrayToString = New String(CChar(Space(1)), u)
                        Exit Function
                    End If

                    Dim X As Byte
                    Res = ""
                    For Each X In byteArray
                        Res = Res & Chr(X).ToString
                    Next X
                    ByteArrayToString = Res
                Catch excpt As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch excpt As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_RECEIPT.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class

Partial Public Class GLDSYS
    Partial Public Structure D_PO_REQ_CHG_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so the argument only makes this
        ''' initializer callable and is not read. A value declared without calling it leaves Tag,
        ''' ExtraData and PociDesc as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 3 gives four elements, indexes 0 through 3.
            ReDim PociDesc(3)
        End Sub
#Region " File Data Variables "
        ' Description: General purpose requisition line item description dataset
        ' Path(s):    ASKREQCHG
        Public PociDiNo As String            'Ref Fund
        Public PociYrNo As String            'Fiscal year number
        Public PociPoNo As String            'Purchase order or requisition number
        Public PociSeqNo As String           'Sequence number
        Public PociChgDate As Date           'Date of entry
        Public PociChgType As String         'Type of change
        Public PociChgUser As String         'User making the change
        <ArraySize(3)> Public PociDesc() As String          'The maximum line length is 75 characters.
        ' The first line starts at col 1 , and each line
        ' must end with a blank space.  The HP3000 processing
        ' program for the call P_PO_GL_STORE_REQ_CHG_DESC, will
        ' break up the lines and insert them as entries in the
        ' file AskReqChg.  The system will number the lines by
        ' putting a decimal number as the last digit of the seq no.
        ' key.  For a line that has multiple lines, the lines will
        ' be put in in reverse order beginning with the last line
        ' in the section.
        Public PociDatePrinted As Date
        Public PociVeCoNo As String          'REF "PoVeCoNo" FROM "PO REQ HEADER"
        Public PociRfu As String             'Ref "Q1" FROM FILE "D_60_SYS"
        Public PociAuditDate As Date         'Date of last activity
        Public PociAuditTime As Integer      'Time of last activity
        Public PociAuditId As String         'Id number of last program
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region
#Region " GetSize Function "
        ''' <summary>
        ''' Returns the marshalled byte length of the chosen layout. Any format string that is
        ''' not "QDBI" after trimming and upper-casing is treated as MPE.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' As in FromString, the format is trimmed and uppercased first, so "qdbi" or
            ' " QDBI" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch excpt As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch excpt As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region

    End Structure
End Class
