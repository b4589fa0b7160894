' Converts one fixed-width text record to and from the private QDBIStruct of FASSET.D_FA_HISTORY,
' where each field is a character array of fixed length. AsString marshals the structure into
' unmanaged memory, copies the bytes out, and hands them to ByteArrayToString, which turns each
' byte into one character. FromString goes the other way: it copies an ANSI string into unmanaged
' memory and reads it back as a new structure. Field order and SizeConst values set every field's
' position, so both directions depend on them. Each helper shows a message box with the error text
' and stack trace, then throws ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class FASSET
    Partial Public Structure D_FA_HISTORY
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Field order is the record layout. Each field's offset is the sum of the SizeConst values
        ''' before it, so inserting, removing or resizing a field shifts every later field. It also
        ''' changes the width that Marshal.SizeOf reports to AsString, FromString and
        ''' ByteArrayToString.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' As a worked example, RefDi takes positions 0-2 of a record, IdNo 3-12, CaNo 13-14
            ''' and TyNo 15-18.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CaNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TyNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Serial() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DataTag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Department() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bldg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Floor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Room() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend LocDescriptor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlFund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlSubfund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ProjectLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ProjectSta() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ProjectFed() As Char
            ''' <summary>
            ''' The cost, quantity and value fields hold numbers as fixed-width text; nothing in
            ''' this structure parses or checks them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UnitCost() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Salvage() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Replace() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Market() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Color() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend License() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RegExpireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InsExpireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend VehicleNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Manufacturer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ManuDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ManuPartNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InsuranceCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcqReason() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAcq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VendorNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VendorName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WarrantNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WarrantDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend InvoiceNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WarrantyDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarrantyYears() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarrantyMonths() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarrantyDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Condition() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DispReason() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DispDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChgd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcLocn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend InvSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvAddDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvAddTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvAddAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InvAddMode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvUpdDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvUpdTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvUpdAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InvUpdMode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LastInvSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastInvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastInvTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastInvAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RollbackDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RollbackTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RollbackAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CreateDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CreateTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CreateAudit() As Char
            ''' <summary>
            ''' ManuModel is the last field, so it fills the final 20 positions of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ManuModel() As Char
            Friend Function AsString() As String
                Try
                    ' The record width from Marshal.SizeOf sizes both the managed byte array and
                    ' the unmanaged block, so the copy below moves exactly one record.
                    Dim iSize As Integer =
                        Marshal.SizeOf(Me)
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim iPtr As IntPtr =
                        Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes each field at its layout offset into the unmanaged
                        ' block, and Copy then moves iSize bytes from there into ByteArray.
                        Marshal.StructureToPtr(Me, iPtr, True)
                        Marshal.Copy(iPtr, ByteArray, 0, iSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(iPtr)
                    End Try
                    ' The result has one character per byte, so its length equals the record
                    ' width.
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    ' Callers get both a dialog and an ApplicationException whose text holds the
                    ' original message and stack trace, because the message box is shown before
                    ' the throw.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses one fixed-width record into a new QDBIStruct and leaves Me unchanged, so the
            ''' caller must keep the return value. A str shorter than one record is first padded
            ''' with spaces to the record length, because PtrToStructure reads a full record from
            ''' the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer =
                        Marshal.SizeOf(Me)
                    Dim iPtr As IntPtr =
                        Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure builds a new boxed structure from the buffer using the layout
                    ' of Me's type, and CType unboxes it into theStruct.
                    Dim theStruct As QDBIStruct =
                        CType(Marshal.PtrToStructure(iPtr, Me.GetType),
                        QDBIStruct)
                    ' The unmanaged copy is released only after PtrToStructure has copied its
                    ' contents into the structure's managed arrays.
                    Marshal.FreeHGlobal(iPtr)
                    Return theStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character, so a record's marshaled bytes become a string of
            ''' the same length. A Nothing array becomes a blank string of record width instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' tsize is the marshaled width of sQDBIInt and is used only for the Nothing
                    ' case below.
                    Dim tsize As Integer =
                Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields tsize spaces, so callers still get a string of
                        ' record width rather than an empty string.
                        Return New String(CType(Space(1), Char), tsize)
                    End If
                    Dim ReturnString As String = ""
                    Dim byteArray_val As Byte
                    ' Each byte goes through Chr, so bytes 65, 66, 67 give "ABC". Bytes above 127
                    ' map through the current ANSI code page.
                    For Each byteArray_val In byteArray
                        ReturnString = ReturnString & Chr(byteArray_val).ToString
                    Next
                    Return ReturnString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16, two bytes per character. Its output is therefore not the
            ''' one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding is little-endian UTF-16, and GetBytes adds no byte-order
                    ' mark, so "AB" becomes the bytes 65, 0, 66, 0.
                    Dim encoding As Encoding =
                        New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
