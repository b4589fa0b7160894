' Defines the fixed-width QDBI record layout nested in PYH_D_LAB_HISTORY and converts it to and
' from a flat string. AsString marshals the structure into unmanaged memory, copies the bytes out,
' and turns them into a string with one character per byte. FromString goes the other way: it
' copies an ANSI string into unmanaged memory and reads the structure back from that buffer. Every
' field is a fixed-length Char array, so each field sits at a fixed offset in declaration order.
' Any failure is shown in a message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure PYH_D_LAB_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order. With the default ANSI char set,
        ''' each Char marshals as one byte, so the record is the sum of the SizeConst values, 216
        ''' bytes. For example, DlhDiSsn occupies offsets 0 to 2 and DlhSsn occupies offsets 3 to
        ''' 11.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
    Private Structure QDBIStruct
            ''' <summary>
            ''' Each SizeConst fixes a field's width. Changing one shifts the offset of every later
            ''' field and changes the total length that AsString produces and FromString pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DlhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DlhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DlhYearNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhWrNoKey() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend DlhAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhPlSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhAcSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhBankTrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhDatePerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DlhPayName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DlhPosition() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DlhRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DlhUnitType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DlhPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DlhStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DlhPaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend DlhRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhRetCodes() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhRetAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhAdjGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DlhFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DlhGrossType() As Char

            Friend Function AsString() As String
                Try
                    ' The byte array and the unmanaged buffer both use this one size, so the copy
                    ' spans exactly one record.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intSize)
                    ' The inner Finally frees the unmanaged buffer even when StructureToPtr or
                    ' Copy throws. The outer Catch then reports the error.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so a 216-byte record yields a 216-character
                    ' string.
                    Return ByteArrayToString(arr)
                    'Handle Exception
                Catch ex As Exception
                    ' The error is shown to the user first and then rethrown. The
                    ' ApplicationException text carries the original message and stack trace, and
                    ' callers still have to catch it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves this one unchanged, so the caller must assign the
            ''' result. A shorter str is first padded with spaces to one full record, because
            ''' PtrToStructure reads the whole layout from the converted buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' PtrToStructure reads only intSize bytes. Input longer than the record is
                    ' passed unchanged, and anything past the first intSize bytes is ignored.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    ' A null str is passed through without padding, and StringToHGlobalAnsi then
                    ' returns a zero pointer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' For a zero pointer PtrToStructure returns Nothing. That case yields a
                    ' default structure whose arrays are all Nothing.
                    Dim PercClass As QDBIStruct = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return PercClass
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the record string from marshaled bytes. AsString calls it after the bytes
            ''' have been copied out of unmanaged memory.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim ArraySize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A null array yields a string of spaces as long as the marshaled record,
                        ' so callers still get a full-width blank record.
                        Return New [String](CChar(Space(1)), ArraySize)
                    End If
                    Dim Temp As [String] = ""
                    ' Chr maps each byte to one character, so the output length equals the input
                    ' length.
                    For Each b As Byte In byteArray
                        Temp = Temp & Chr(b).ToString
                    Next
                    Return Temp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes([str])
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
