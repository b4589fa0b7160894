' Maps a fixed asset masterfile record onto fixed-width character fields and converts it between
' that layout and a flat string. HPStruct inside FIXED_ASSET holds one record as 604 one-byte ANSI
' characters. AsString copies those fields to unmanaged memory and turns the bytes into a string,
' one character per byte. FromString pads such a string back to full width and reads it into a new
' HPStruct. Both rely on fields being laid out in declaration order at their SizeConst widths.
' QDBIStruct describes a wider 678-character variant of the same record, which lacks a few
' HPStruct fields.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Imports Statements"

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.LanguageExtensions

#End Region

#Region "FASSET Class"

''' <summary>
''' Class manages entire FA masterfile including assigning assets to location.
''' </summary>
Partial Public Class FASSET
#Region "FIXED_ASSET Structure"

    ''' <summary>
    ''' Structure that represents a Fixed Asset
    ''' </summary>
    ''' <remarks>
    ''' One of the data structures defined in both FASSET.INC (C++) and FASSET.AS (Clipper)
    ''' Required for using QECREATE to create file with correct data structure
    ''' </remarks>
    Partial Public Structure FIXED_ASSET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Holds one record as fixed-width character arrays laid out back to back in declaration
        ''' order. Each Char marshals as a single ANSI byte, so the record spans 604 bytes, with
        ''' RefDi at byte 0 and Rfu50 ending at byte 603. Field widths come only from SizeConst, and
        ''' a changed width moves every field after it. Before AsString runs, each array should hold
        ''' exactly its SizeConst elements, because StructureToPtr rejects an embedded array whose
        ''' length differs from the declared one.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Bytes 0 to 1 of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDi() As Char
            ''' <summary>
            ''' Bytes 2 to 11. DiNo follows at 12 to 13, a field that QDBIStruct does not have.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend IdNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CaNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TyNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend Serial() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend DataTag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Department() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Bldg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Floor() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Room() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend LocDescriptor() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlFund() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlSubfund() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlObject() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectLoc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectSta() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectFed() As Char
            ''' <summary>
            ''' Bytes 194 to 199. The amount fields UnitCost through Market are each six characters
            ''' wide here, while QDBIStruct gives them 11 or 12.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend UnitCost() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Quantity() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Salvage() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Replace() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Market() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Model() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Color() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend License() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RegExpireDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InsExpireDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend VehicleNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend Manufacturer() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ManuDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend ManuPartNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InsuranceCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AcqReason() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateAcq() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend VendorNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend VendorName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WarrantNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WarrantDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PoNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend InvoiceNo() As Char
            ''' <summary>
            ''' Bytes 390 to 429. This is the widest field before the trailing reserve; QDBIStruct
            ''' gives it 50 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WarrantyDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WarrantyYears() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WarrantyMonths() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WarrantyDays() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Condition() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DispReason() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DispDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateChgd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Status() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BcLocn() As Char
            ''' <summary>
            ''' Bytes 466 to 467, directly ahead of InvSet at 468 to 473. QDBIStruct has no such
            ''' field, so InvSet starts at 546 there.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend InvDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend InvSet() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvAddDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvAddTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvAddAudit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend InvAddMode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvUpdDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvUpdTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InvUpdAudit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend InvUpdMode() As Char
            ''' <summary>
            ''' Bytes 502 to 503. There is no matching field in QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend LastInvDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend LastInvSet() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LastInvDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LastInvTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LastInvAudit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RollbackDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RollbackTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RollbackAudit() As Char
            ''' <summary>
            ''' Bytes 534 to 553.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend ManuModel() As Char
            ''' <summary>
            ''' Bytes 554 to 603, the last field. It brings the record to the 604 characters that
            ''' FromString pads to.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Rfu50() As Char

            'User-defined function to convert structure into a string
            Friend Function AsString() As String
                ' Converts this record to a string in three steps: marshal the structure into an
                ' unmanaged block, copy that block into a managed byte array, and map each byte to
                ' one character in ByteArrayToString. The result therefore has one character per
                ' marshalled byte, so a full HPStruct yields a 604-character string. Passing that
                ' string to FromString reads the same bytes back into the same fields.
                Try
                    ' Marshal.SizeOf reports the unmanaged size from the layout attributes, not
                    ' the managed size. The unmanaged buffer and the byte array both use this
                    ' value, so the copy moves the record exactly.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    'Both managed and unmanaged buffers required.
                    Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block from AllocHGlobal is not managed by the garbage collector. It must
                    ' be released by hand, which the Finally below does.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                    ' throws, for example on an array of the wrong length. The Catch below still
                    ' reports the error.
                    Try
                        'copy the structure to unmanaged memory
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)

                        'copy from unmanaged to managed memory
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        'free unmanaged memory
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    'call user-defined function to put everything together as a string
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' A modal message box shows the error text and stack trace before anything is
                    ' thrown. A caller gets control back only after the user dismisses it, which
                    ' matters when this runs without a user watching.
                    MsgBox("Error in Internal AsString.  " & _
                           "Class>FASSET and structure>FIXED_ASSET.  " & _
                           "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    ' The replacement exception carries the original message and stack trace only
                    ' as text inside its own message; the original exception is not attached.
                    ' Callers that catch by type see ApplicationException whatever went wrong
                    ' underneath.
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                                                   "Class>FASSET and structure>FIXED_ASSET.  " & _
                                                   "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new HPStruct from a flat string and leaves this instance
            ''' untouched. Me supplies only the marshalled size and the target type. The string is
            ''' read byte by byte in field order: the first 2 characters go to RefDi, the next 10 to
            ''' IdNo, and so on through Rfu50.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' str is laid out field by field in declaration order, and a shorter one is first
                ' padded with spaces to 604 characters. A string from AsString has exactly that
                ' length.
                Try
                    'Both managed and unmanaged buffers are required.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the string into unmanaged memory using the system
                    ' ANSI code page, one byte per character for single-byte text. For example,
                    ' "AB" is padded to "AB" followed by 602 spaces, so RefDi receives "AB" and
                    ' every later field receives spaces. A string longer than 604 characters is
                    ' copied in full, but only its first 604 bytes are read into fields.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the bytes into new managed arrays for each field. Once
                    ' this returns, the structure no longer depends on the unmanaged block.
                    Dim strct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The ANSI copy is released once the structure holds its own arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ' The caller receives the parsed copy. Any use of the record goes through this
                    ' return value, since this instance is not changed.
                    Return strct
                Catch ex As Exception
                    ' Same reporting as in AsString: a modal box with the message and stack trace,
                    ' then an ApplicationException built from that text.
                    MsgBox("Error in Internal FromString.  " & _
                           "Class>FASSET and structure>FIXED_ASSET.  " & _
                           "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    ' The original exception survives only as text within this message.
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                                                   "Class>FASSET and structure>FIXED_ASSET.  " & _
                                                   "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            'User-defined function to put bytes together as a string
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Turns marshalled record bytes into a string of the same length, one character
                ' per byte. For a Nothing argument it instead returns a blank string as wide as
                ' sHPInt marshals.
                Try
                    ' This size is used only for the Nothing case below. For a non-empty array,
                    ' the output length always equals the array length.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Space(1) yields a single space, and New String repeats it size times, giving
                    ' a record of all spaces.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
                    ' Starting from an empty string means an empty array produces an empty result,
                    ' not a blank record.
                    Dim strTmp As String = ""
                    Dim bytes() As Byte = byteArray
                    ' Bytes are taken in array order, which is the marshalled field order, so
                    ' character positions match the field offsets listed on HPStruct.
                    For Each element As Byte In bytes
                        ' Chr maps each byte through the current ANSI code page, so byte values 32
                        ' to 126 become the same ASCII characters. The concatenation builds a new
                        ' string on every pass, which costs time proportional to the square of the
                        ' record length.
                        strTmp = strTmp & Chr(CInt(element)).ToString()
                    Next
                    ' For a full record this is 604 characters, the width FromString pads to.
                    Return strTmp
                Catch ex As Exception
                    ' Reported the same way as the other conversions, with a modal box first and
                    ' then an exception built from the text.
                    MsgBox("Error in ByteArrayToString.  " & _
                           "Class>FASSET and structure>FIXED_ASSET.  " & _
                           "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    ' Wraps the failure as text in an ApplicationException so callers see one
                    ' exception type.
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                                                   "Class>FASSET and structure>FIXED_ASSET.  " & _
                                                   "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Encodes a string as UTF-16 little-endian, two bytes per character, which differs
            ''' from the one-byte-per-character ANSI form used by AsString and FromString. For
            ''' example, "AB" becomes the four bytes 41 00 42 00. A 604-character record would
            ''' therefore give 1208 bytes here, twice the marshalled record size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding's default constructor selects little-endian byte order.
                    ' GetBytes writes no byte-order mark, so the output holds only the character
                    ' data.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' A Nothing argument makes GetBytes throw; the Catch below reports it and
                    ' rethrows as an ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' Same modal report as the other conversions in this structure.
                    MsgBox("Error in StringToByteArray.  " & _
                           "Class>FASSET and structure>FIXED_ASSET.  " & _
                           "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                    ' Rethrown with the original message and stack trace folded into the text.
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                                                   "Class>FASSET and structure>FIXED_ASSET.  " & _
                                                   "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ' default .NET to vb6 structures do not work for DATE variables
        '   - code here is used to correct these variables after the call to the No-SQL DLL C++ functions
        '   - if the field is blank (spaces) function returns NULL DATE (i.e. December 30, 1899)
        '       - calling CDATE on this value return empty string
        ' vb6 to .NET structures - extra byte needed between SHORT and LONG variables
        '   - see WHTAXID.vb - SupportFactory and OTI variables EXAMPLE

        ' only FIXED_ASSET has fundemental differences between .NET and vb6
        '   - during online processing - seen with variable InvSet - switched to using FASSETSI masterfile.
        '       - Uses STRING86 so no conversion required

        'below - only need code for business date portion of the structures which is transferred during LOADQDBI
        '   both are PHYSINVLOC - MSG86-Part1 structures
        ' ADDNEWFA and MODFA process should remain unchanged and use DI masterfile pass thru here.
        '   - uses FASSETSI masterfile which uses Length only.

#Region "Enhanced HP Structure LOADQDBI"
        ''' <summary>
        ''' Same structure as in structures.h on 12/20/2011 - need to reformat into a Tab separated File if keep
        ''' </summary>
        ''' <remarks>
        ''' Copied and pasted from Structures.vb and then comparing with structures.h (or structures.inc) for VB6
        ''' Changed below to compile in Framework 4 but with parts for Framework 3.5 for File I/O.
        ''' </remarks>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBIStruct lays out the same record in a wider form: each field marshals as ANSI
            ''' bytes of its SizeConst in declaration order, totalling 678 bytes against HPStruct's
            ''' 604. Beyond the different widths, it has no DiNo, InvDi, LastInvDi or Rfu50 fields,
            ''' so offsets differ from HPStruct almost everywhere. Here RefDi takes 3 characters
            ''' instead of 2, and IdNo starts at byte 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RefDi() As Char          ' 1.B1  hp*3
            ''' <summary>
            ''' Bytes 3 to 12. CaNo follows directly at 13 to 14, since this layout has no DiNo
            ''' between them.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend IdNo() As Char           ' 2.B3  hp*10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CaNo() As Char           ' 3.B2  hp*2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TyNo() As Char           ' 4.B1  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char           ' 5.B1  hp*30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend Serial() As Char         ' 6.B1  hp*20
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend DataTag() As Char        ' 7.B3  hp*10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiNo() As Char           ' 8.B3  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Department() As Char     ' 9.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Bldg() As Char           '10.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Floor() As Char          '11.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Room() As Char           '12.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend LocDescriptor() As Char  '13.B1  hp*30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlFund() As Char         '14.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlSubfund() As Char      '15.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend GlObject() As Char       '16.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectLoc() As Char     '17.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectSta() As Char     '18.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProjectFed() As Char     '19.B3  hp*8
            ''' <summary>
            ''' Bytes 193 to 204, twice HPStruct's width. The following amount fields are 11 or 12
            ''' characters wide, so Market ends at byte 251.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend UnitCost() As Char       '20.B1  hp*12
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=11)> _
            Friend Quantity() As Char       '21.B1  hp*11
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Salvage() As Char        '22.B1  hp*12
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Replace() As Char        '23.B1  hp*12
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Market() As Char         '24.B1  hp*12
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Model() As Char          '25.B1  hp*10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Color() As Char          '26.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend License() As Char        '27.B1  hp*10
            ''' <summary>
            ''' The date fields here are 8 characters wide, where HPStruct gives them 4. The same
            ''' record date therefore cannot be copied between the two layouts position for
            ''' position.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RegExpireDate() As Char  '28.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InsExpireDate() As Char  '29.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend VehicleNo() As Char      '30.B2  hp*10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend Manufacturer() As Char   '31.B1  hp*20
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ManuDate() As Char       '32.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend ManuPartNo() As Char     '33.B2  hp*20
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InsuranceCode() As Char  '34.B3  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AcqReason() As Char      '35.B1  hp*2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateAcq() As Char        '36.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend VendorNo() As Char       '37.B1  hp*6  MORE+DESCRIPTION  37-2.AC1  hp*2 3/25/99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend VendorName() As Char     '38.B3  hp*30  MORE+DESCRIPTION 3/25/99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WarrantNo() As Char      '39.B1  hp*8  09/12/2011 - was </>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WarrantDate() As Char    '40.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PoNo() As Char           '41.B1  hp*6  MORE+DESCRIPTION  37-2.AC1  hp*2 3/25/99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend InvoiceNo() As Char      '42.B1  hp*12  MORE+DESCRIPTION 3/25/99
            ''' <summary>
            ''' Bytes 438 to 487. It is 10 characters wider than in HPStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Acctclass() As Char      '49.B1  hp*50
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WarrantyDate() As Char   '53.B3  hp*8
            ''' <summary>
            ''' The warranty year, month and day counts each take 4 characters here, against 2 in
            ''' HPStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WarrantyYears() As Char  '56.B1  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WarrantyMonths() As Char '57.B1  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WarrantyDays() As Char   '56.B1  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Condition() As Char      '57.B1  hp*2-->DELETED 3/25/99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DispReason() As Char     '58.B1  hp*2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DispDate() As Char       '59.B3  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateChgd() As Char       '60.B2  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Status() As Char         '61.B1  hp*2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprId() As Char          '62.B1  hp*8
            ''' <summary>
            ''' Bytes 538 to 545. InvSet follows directly at 546 to 551, because this layout has no
            ''' InvDi field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BcLocn() As Char         '63.B1  hp*8
            '                                '64.B1  hp*2
            '                                '65.B1  hp*4
            '                                '66.B1  hp*4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend InvSet() As Char         '67.B1  hp*6  DEFINED HERE FOR BUSINESS DATE UPDATES ON THE PHYSICS
            '                                             masterfiles.  CAN BE CHECKED VS ALL OTHER features as syas.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvAddDate() As Char     '68.B1  hp*8
            ''' <summary>
            ''' As in every field here, SizeConst sets the width, not the trailing note. InvAddTime
            ''' occupies bytes 560 to 567.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvAddTime() As Char     '69.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvAddAudit() As Char    '70.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend InvAddMode() As Char     '71.B1  hp*2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvUpdDate() As Char     '72.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvUpdTime() As Char     '73.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend InvUpdAudit() As Char    '74.B1  hp*8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend InvUpdMode() As Char     '75.B1  hp*2
            '                                '76.B1  hp*1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend LastInvSet() As Char     '77.B1  hp*6
            ''' <summary>
            ''' LastInvSet takes bytes 604 to 609, directly after InvUpdMode, because there is no
            ''' LastInvDi field. LastInvDate then takes 610 to 617.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend LastInvDate() As Char    '78.B1  hp*8
            ''' <summary>
            ''' SizeConst gives 8 characters, bytes 618 to 625, even though the trailing note says
            ''' 4. The same holds for each field from here through RollbackAudit.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend LastInvTime() As Char    '79.B1  hp*4
            ''' <summary>
            ''' Bytes 626 to 633.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend LastInvAudit() As Char   '80.B0  hp*4
            ''' <summary>
            ''' Bytes 634 to 641.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RollbackDate() As Char   '81.B1  hp*4
            ''' <summary>
            ''' Bytes 642 to 649.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RollbackTime() As Char   '82.B1  hp*4
            ''' <summary>
            ''' Bytes 650 to 657. ManuModel then takes the last 20 bytes, 658 to 677, so the layout
            ''' ends there with no reserve field like HPStruct's Rfu50.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RollbackAudit() As Char  '83.B1  hp*4
            'ADD FIELDS AS C1.C1 AND C1.C2 AT THE END OF THE VB.NET5 STRUCTURE
            '   THEIR MODEL NUMBER TOOK TWO LINES OF THEIR FEXTRA.DBF.  THEY NEED TO BE MOVED INTO THEIR FASSET.DBF AS FA.Model comment in FA.Model
            '   BUT TO GET AROUND THEIR MODEL NUMBER HAVING MORE THAN 10 CHARACTERS AT SOME FA CATEGORIES THEIR MANAGEMENT
            '   WANTED TO LEAVE THEIR FA.Model fields empty so that all fasset extract and update programs would ignore there values.
            '   CAN MAKE A GLOBAL UPDATE TO FIRST IDENTIFY THEIR OUT OF RANGE FA.Model VALUES

            'ADD FIELDS BELOW EVEN THOUGH THEIR FEXTRA.DBF IS EMPTY.
            '   THERE ARE TWO LINE READS THROUGH THEIR MASTERFILE UPDATE PROGRAMS THAT PERFORM GETS ON AAC?? RECORDS BUT DON'T
            '   PROCESS THE RETURNED DATA BUT I DON'T THINK THE PROCESSING WILL CAUSE A PROBLEM.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend ManuModel() As Char
            '_____________________________________________________________________


        End Structure

#End Region

    End Structure

#End Region

#Region "Constants"

#Region "HP Structures"
#End Region

#End Region

#Region "Constructors"

#End Region

#Region "Enumerations"

#End Region

#Region "Methods"

#Region "Public Methods"
#End Region
#End Region

#Region "Properties"
#End Region

#Region "Delegates and Events"
#End Region

#Region "Private Methods"
#End Region

#Region "Finalizers"
#End Region

End Class

#End Region
