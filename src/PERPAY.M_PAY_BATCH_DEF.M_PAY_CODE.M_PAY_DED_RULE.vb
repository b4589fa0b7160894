' Converts pay-code master records between their public fields and fixed-width character records
' in two layouts: "QDBI", or the HP layout for any other format string. Public AsString pads or
' encodes each field into a Shared scratch layout structure, marshals it to unmanaged memory and
' turns each byte into one character. FromString goes the other way through an ANSI buffer and
' PtrToStructure, then decodes each field into a new M_PAY_CODE. Every instance shares the two
' scratch structures, so each call overwrites what the last one left. The interface members
' forward to these two methods.
Option Strict Off
Imports LorroZo.TELTANORNetBase

Imports System.Runtime.InteropServices

#Region "PERPAY Namespace"

Partial Public Class PERPAY

#Region "Master File Definitions"

#Region "PAY CODE  (PERPAY 1.24) Definition"

    Partial Public Structure M_PAY_BATCH_DEF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Core record data for this case record.  A pay rule
        ''' may have an associated set of rule-details.  
        ''' </summary>
        ''' <remarks></remarks>
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Each byte becomes one character through Chr, so an n-byte buffer gives an
            ''' n-character string. The enclosing structure's shared sQDBIInt is read only to size
            ''' the blank result used when the array is Nothing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a record-width run of spaces rather than an empty
                        ' string, so the result keeps the full layout length.
                        Return New [String](" ", size)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next
                    Return sb.ToString()
                Catch e As Exception
                    ' The user sees the message box first, then a new ApplicationException is
                    ' thrown. It carries the original message and stack trace only as text, so its
                    ' InnerException is Nothing; every Catch block in this file follows the same
                    ' pattern.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character ("AB" gives 4
            ''' bytes). That does not match the one byte per character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
#End Region

#Region "Pay class struct"

    ''' <summary>
    ''' This structure allows the temp paycode class to be stored and referenced 
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure M_PAY_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Set to a fresh Object only by the String constructor; nothing shown here reads it.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Allocated only by the String constructor. A structure made with Dim x As M_PAY_CODE, or
        ''' New M_PAY_CODE() with no argument, leaves this Nothing.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' In both layouts No, Name and NameAbbr are 2, 30 and 8 characters wide. AuditId is 8 wide
        ''' in QDBI and 4 in the HP layout.
        ''' </summary>
        Public No As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32

        ''' <summary>
        ''' These scratch records are Shared, so all M_PAY_CODE values use them. AsString fills one
        ''' and reads it back within the same call, and FromString replaces one wholesale before
        ''' decoding it.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' The dummy argument is never read. A structure cannot declare its own parameterless Sub
        ''' New, so taking a parameter is how this initialisation of Tag and ExtraData gets run.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' This trims and uppercases the format first, as AsString and FromString do. "qdbi" or
        ''' " QDBI" reports the QDBI size, and any other value reports the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf takes the size from the type's layout, so an unfilled shared
                    ' instance still reports the full width: 64 for QDBI, as 2+30+8+8+8+8.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the record into the shared scratch structure for the chosen layout, then returns
        ''' that structure's marshaled text. Each string field is padded to its width before it is
        ''' handed to VBStrToHPStr, and a Nothing field becomes spaces. For example, No = "7"
        ''' becomes "7 " and No = Nothing becomes "  ".
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                Try
                    With sQDBIInt
                        If Not Me.No Is Nothing Then
                            .No = VBStrToHPStr(Me.No.PadRight(2), 2)
                        Else
                            .No = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.Name Is Nothing Then
                            .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not Me.NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        ' In the QDBI layout AuditId is 8 wide. PadRight only lengthens, so a
                        ' longer value reaches VBStrToHPStr unshortened along with the width 8.
                        If Not Me.AuditId Is Nothing Then
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date and time go through the unsigned-numeric helpers into
                        ' 8-character fields. They match the 8-wide AuditDate and AuditTime arrays
                        ' in QDBIStruct.
                        .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
                        .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                    End With
                    ' The text is taken from the shared structure right after the With block fills
                    ' it, before any other call can replace it.
                    Return sQDBIInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            Else
                Try
                    ' HP branch: this path runs for every format other than "QDBI", including an
                    ' empty or misspelled one.
                    With sHPInt
                        If Not Me.No Is Nothing Then
                            .No = VBStrToHPStr(Me.No.PadRight(2), 2)
                        Else
                            .No = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.Name Is Nothing Then
                            .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not Me.NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Me.AuditId Is Nothing Then
                            ' In the HP layout AuditId is only 4 wide, half the QDBI width, so the
                            ' same value is padded to 4 here.
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The date and time use the COMP helpers and land in 4-character fields,
                        ' matching the 4-wide arrays in HPStruct.
                        .AuditDate = VBDateToCOMP(Me.AuditDate)
                        .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)
                    End With
                    Return sHPInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new M_PAY_CODE and leaves Me untouched, so the caller must use the result. The
        ''' shared scratch structure is overwritten with the parsed record along the way.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAY_CODE
            Try
                ' The String constructor is used so the result has Tag and ExtraData allocated.
                ' IsDirty stays at its default False.
                Dim item As New M_PAY_CODE(Nothing)
                Dim dfs As String = Trim(UCase(DataFormatString))
                If dfs = "QDBI" Then
                    ' The parsed layout replaces the shared scratch value before the With block
                    ' reads its fields.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' New String turns each fixed-width char array back into text for
                        ' HPStrToVBStr. An array wider than its value arrives with the padding
                        ' still in it.
                        item.No = HPStrToVBStr(New String(.No))
                        item.Name = HPStrToVBStr(New String(.Name))
                        item.NameAbbr = HPStrToVBStr(New String(.NameAbbr))
                        item.AuditId = HPStrToVBStr(New String(.AuditId))
                        ' Date and time are decoded with the unsigned-numeric readers, the
                        ' counterparts of the QDBI writers in AsString.
                        item.AuditDate = HPUnsignedNumToVBDate(New String(.AuditDate))
                        item.AuditTime = HPUnsignedNumToVar(New String(.AuditTime), 0)
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        item.No = HPStrToVBStr(New String(.No))
                        item.Name = HPStrToVBStr(New String(.Name))
                        item.NameAbbr = HPStrToVBStr(New String(.NameAbbr))
                        item.AuditId = HPStrToVBStr(New String(.AuditId))
                        ' The HP layout decodes with the COMP readers, mirroring VBDateToCOMP and
                        ' VarToCOMP in AsString.
                        item.AuditDate = COMPToVBDate(New String(.AuditDate))
                        item.AuditTime = COMPToVar(New String(.AuditTime), 0)
                    End With
                End If
                Return item
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The field order is the record order. Each char array is marshaled as its SizeConst count
        ''' of characters, so reordering fields or changing a SizeConst moves every later offset.
        ''' The widths are 2, 30, 8, 4, 4 and 4.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' 1..2  STR2    SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend No As Char()

            ''' <summary>
            ''' 3..32 STR30   SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name As Char()

            ''' <summary>
            ''' 33..40 STR7    SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr As Char()

            ''' <summary>
            ''' 47..50  STR4    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId As Char()

            ''' <summary>
            ''' 51..54  DATE    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate As Char()

            ''' <summary>
            ''' 55..58  TIME    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime As Char()

            ''' <summary>
            ''' Marshals this structure into a temporary unmanaged block of exactly its size, copies
            ''' the bytes out, and returns them as one character per byte.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' size and the array length both come from the same Marshal.SizeOf call, so
                    ' Marshal.Copy fills arr exactly, with no slack at the end.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' StructureToPtr writes each char array as its SizeConst count of bytes at
                        ' its offset. AsString sets every field before this runs.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The Finally block frees the unmanaged block even when the
                        ' struct-to-pointer step or the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Reads a record from text by copying it into an unmanaged ANSI buffer and laying this
            ''' structure's type over it. The result is a new value and Me is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_PAY_CODE.HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding to size makes the buffer at least as long as the structure, so
                    ' PtrToStructure never reads past a short input. A longer string is kept
                    ' whole, and only its first size characters are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the bytes into a new managed value, so the buffer can
                    ' be freed on the next line without affecting item.
                    Dim item As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), M_PAY_CODE.HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return item
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same per-byte conversion as the QDBI helper, but the blank result for a Nothing
            ''' array is sized from the shared HP scratch record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](" ", size)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next
                    Return sb.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes to UTF-16, two bytes per character. The layouts above use one byte per
            ''' character instead.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Core record data for this case record.  A pay rule
        ''' may have an associated set of rule-details.  
        ''' </summary>
        ''' <remarks></remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure QDBIStruct

            ''' <summary>
            ''' 1..2  STR2    SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend No As Char()

            ''' <summary>
            ''' 3..32 STR30   SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name As Char()

            ''' <summary>
            ''' 33..40 STR7    SYSTEM
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr As Char()

            ''' <summary>
            ''' 41..48  STR4    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId As Char()

            ''' <summary>
            ''' 49..56  DATE    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate As Char()

            ''' <summary>
            ''' 57..64  TIME    INTERNAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime As Char()


            ''' <summary>
            ''' Same marshal-and-copy path as HPStruct.AsString. Here the size comes from the QDBI
            ''' layout, 64 bytes, so the result is 64 characters.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' With CharSet Ansi on this layout, each char element is written as one
                        ' byte, which keeps byte offsets equal to character offsets.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is padded to 64 chars with spaces, since every field is read from a
            ''' fixed offset.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_PAY_CODE.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character, which matches the Ansi
                    ' layout read on the next line.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim item As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), M_PAY_CODE.QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return item
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives 64 spaces, the QDBI record width.
                        Return New [String](" ", size)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next
                    Return sb.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Produces two bytes per character, so its output for a 64-character record would be
            ''' 128 bytes, not 64.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_CODE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Serializes this instance; the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The parsed record comes back as a new boxed M_PAY_CODE; this instance keeps its old
        ''' field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

#End Region

#Region "Deduction Rule Definition"

    Partial Public Structure M_PAY_DED_RULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' As in M_PAY_CODE, Tag and ExtraData are allocated only by the String constructor below.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Only PdrDiNo is set apart from the other Pdr fields. No conversion code shown here reads
        ''' or writes it.
        ''' </summary>
        Public PdrDiNo As String

        Public PdrCode As String
        Public PdrName As String
        Public PdrAbbr As String

        ''' <summary>
        ''' The audit trio follows M_PAY_CODE: an identifier string, a Date and an Int32 time.
        ''' </summary>
        Public PdrAuditId As String
        Public PdrAuditDate As Date
        Public PdrAuditTime As Int32

        ''' <summary>
        ''' Shared scratch records for this structure's two layouts, used by every M_PAY_DED_RULE
        ''' value in the same way as in M_PAY_CODE.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' The dummy argument is unused. It exists only so this initialisation can run, since a
        ''' structure cannot declare its own parameterless Sub New.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

    End Structure

#End Region

#End Region

End Class
#End Region
