' Converts one fixed-width history record to and from a string through interop marshalling.
' HPStruct holds each field as a fixed-length Char array. With sequential layout and the ANSI
' character set, each char takes one byte, so the record's length is the sum of its SizeConst
' values. AsString marshals an instance to unmanaged memory, copies the bytes back and turns each
' byte into one character. FromString runs the reverse path: it writes a string to unmanaged
' memory as ANSI and reads a new structure back from it.
Imports System.Runtime.InteropServices
Imports QSSNETBase
Imports LorroZo.TELTANORNetBase


Partial Public Class FASSET

    Partial Public Structure D_FA_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Field order and SizeConst values define the record layout, with each field starting
        ''' where the previous one ends. For example, RefDi takes bytes 0–1, IdNo bytes 2–11 and
        ''' DiNo bytes 12–13. Inserting, removing, resizing or reordering any field shifts every
        ''' later offset and the total length, so strings built against the old layout no longer
        ''' line up.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend UnitCost() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Salvage() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Replace() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Market() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Color() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend License() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RegExpireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InsExpireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend VehicleNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Manufacturer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ManuDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ManuPartNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InsuranceCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcqReason() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAcq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VendorNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VendorName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WarrantNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarrantDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend InvoiceNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarrantyDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarrantyYears() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarrantyMonths() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarrantyDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Condition() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DispReason() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DispDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChgd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcLocn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InvDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend InvSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvAddDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvAddTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvAddAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InvAddMode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvUpdDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvUpdTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvUpdAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InvUpdMode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LastInvDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LastInvSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastInvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastInvTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastInvAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RollbackDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RollbackTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RollbackAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CreateDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CreateTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CreateAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ManuModel() As Char
            ''' <summary>
            ''' ManuModel ends at offset 566, so Rfu50 fills offsets 566 to 615 and closes the
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50() As Char

            Friend Function AsString() As String

                Try
                    ' Marshal.SizeOf measures the unmanaged layout, one byte per Char here, not
                    ' the managed arrays; the same value sizes the buffer, the allocation and the
                    ' copy.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each Char array is written as ANSI bytes into its fixed slot, in
                        ' declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The unmanaged block is released in Finally, whether or not the copy
                        ' succeeded.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The result has one character per byte, so its length equals size and a
                    ' field's byte offset is also its character index.
                    Return ByteArrayToString(arr)
                Catch e As Exception

                    ' The error is shown in a dialog before it is rethrown, so a caller that
                    ' catches the ApplicationException has already had a message box displayed.
                    ' The original message and stack trace are copied into the new exception's
                    ' text rather than attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves Me unchanged; Me only supplies
            ''' the size and the type to read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes and PtrToStructure reads
                    ' Marshal.SizeOf(Me) bytes from the start. The string should carry the record
                    ' in the field order above; a shorter one is first padded with spaces to 616
                    ' characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Only the first size bytes are read, so text beyond the record length in a
                    ' longer string is dropped. Characters with no ANSI equivalent come back as
                    ' whatever the system ANSI conversion produced for them.
                    Dim retVal As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The block can be freed right after reading because PtrToStructure has
                    ' already copied the bytes into new arrays inside retVal.
                    Marshal.FreeHGlobal(ptr)

                    Return retVal
                Catch e As Exception

                    ' The same report-then-rethrow pattern as AsString applies, so a bad input
                    ' string produces both a dialog and an ApplicationException.
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Each byte is widened to one character with Chr, and byte values above 127 map
            ''' through the system's ANSI code page. For example, the three bytes 65, 66, 67 yield
            ''' "ABC".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' The size from sHPInt is used only when the array is Nothing. In that case
                    ' the function returns a run of spaces of that length instead of an empty
                    ' string.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
                    Dim retStr As String = ""
                    ' The result is built by appending one character per byte. This keeps byte
                    ' index and character index equal, which is what lets AsString's output be
                    ' read by offset.
                    For Each b As Byte In byteArray
                        retStr += Chr(b).ToString
                    Next
                    Return retStr
                Catch e As Exception

                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding produces UTF-16 little-endian bytes, and GetBytes adds no
                    ' byte order mark. The result is two bytes per character, so "AB" gives 65, 0,
                    ' 66, 0. That is twice the string's length and not the one-byte-per-character
                    ' layout that AsString and FromString use.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception

                    ' Like the other helpers, it shows the error in a message box and then throws
                    ' an ApplicationException whose text carries the message and stack trace.
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_FA_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

        End Structure


    End Structure


End Class
