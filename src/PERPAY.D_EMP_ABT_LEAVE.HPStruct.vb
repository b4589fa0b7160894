' Converts one fixed-width leave record of 218 single-byte characters between the packed HPStruct
' layout and a .NET String. AsString marshals the structure into unmanaged memory, copies the
' bytes out and turns them into one character per byte through ByteArrayToString. FromString goes
' the other way: it pads the text, converts it to ANSI in unmanaged memory and reads a new
' HPStruct from it. Each helper reports a failure with a message box and then throws an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure D_EMP_ABT_LEAVE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Sequential layout with pack 1 and an Ansi character set means each Char is marshalled as
        ''' one byte, with no gaps between fields. The record is therefore the fields laid end to
        ''' end in declaration order: EalDiSsn at offsets 0–1, EalSsn0 at 2, EalSsn at 3–11, and so
        ''' on up to byte 217. Reordering, adding or resizing any field shifts every later offset
        ''' and changes the 218-byte total that FromString pads to.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend EalSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalLg As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalLgNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalLgCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalLgStartDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalLgEndDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBaseDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalPayRate As Char()
            ''' <summary>
            ''' The ten balance slots fill 40 bytes starting at offset 36, four bytes each. Slot n
            ''' starts at 36 + 4·(n−1), so EalBalance_10 sits at 72–75.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalBalance_10 As Char()
            ''' <summary>
            ''' The ten one-byte probation flags take offsets 76–85, so EalProbFlag_n is the single
            ''' byte at 75 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalProbFlag_10 As Char()
            ''' <summary>
            ''' The probation end dates take offsets 86–125, four bytes per slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalProbEndDate_10 As Char()
            ''' <summary>
            ''' These two bytes sit at 126–127, between the probation block and the override block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EalHrsOrDys As Char()
            ''' <summary>
            ''' The ten one-byte override flags take offsets 128–137.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend EalOverrideFlag_10 As Char()
            ''' <summary>
            ''' The override rates take offsets 138–177, four bytes each. The ten four-byte fields
            ''' that follow fill 178–217 and end the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalOverrideRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalHoursPerDay As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalDaysPerYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalMonthsPerYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalDateLastRolled As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalDateLastChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalDockRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend EalAltDockRate As Char()

            ''' <summary>
            ''' Serialises the current field values into the 218-character record text, one
            ''' character per marshalled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf reports the unmanaged size from the layout attributes, 218
                    ' here, and not the size of the managed arrays.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each Char array as Ansi bytes into the native
                        ' buffer at its layout offset.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' The native buffer is released in Finally, so it is freed even when the
                        ' marshalling or the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The managed byte copy is turned into text only after the native memory is
                    ' gone, so the result never refers to the unmanaged buffer.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message box appears before the throw, so a failure waits for the user
                    ' before the caller sees the exception. The ApplicationException carries the
                    ' original message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from record text and returns it; the instance it is called on
            ''' is used only for its size and type and is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens the text. A 200-character input gains 18 spaces,
                    ' while a 230-character input stays as is and only its first 218 bytes are
                    ' read. StringToHGlobalAnsi converts the characters with the system ANSI code
                    ' page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads 218 bytes from the buffer, so a shorter input was
                    ' padded with spaces to the 218 characters of the layout.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The buffer can be freed at this point because PtrToStructure has already
                    ' copied every field into new managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    ' The caller must use this return value, since the fields of the calling
                    ' instance stay as they were.
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so 218 bytes give a 218-character string whose
            ''' positions match the layout offsets.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing input yields a string of spaces whose length is whatever
                    ' Marshal.SizeOf reports for sHPInt.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr gives the character with the same code for bytes 0–127. For bytes
                        ' above 127, the result depends on the current code page.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 through UnicodeEncoding, which uses two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A 218-character string gives 436 bytes here, twice the
                    ' one-byte-per-character record size that AsString and FromString work with.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#Region "Database Access"

#End Region 'Database Access

    End Structure 'D_EMP_ABT_LEAVE
End Class
