Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

    Partial Public Structure M_PAYROLL_PROFLE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "qdbi data structure"
        ''' <summary>
        ''' Every field is a fixed-width Char array. Under the default ANSI marshalling each Char
        ''' takes one byte, so the widths add up to 163 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' The marshalled layout is sequential, so field order is byte order. Moving or
            ''' resizing a field shifts every later field's offset in the flat text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend MppDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppUser() As Char                 'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppJbNo() As Char             'PIC X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MppPcNo() As Char                 'PIC X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MppRetSystem() As Char            'PIC X(2)
            '*MppRetFundCoding^. redefines MppRetCoding
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppRetCoding() As Char        'PIC X(8)
            '*MppRetEssions&    redefines MppRetCoding
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MppSui() As Char 'PIC X       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MppFica() As Char 'PIC X       '
            '*MppRetEssions&^. redefines MppRetCoding
            '*    05 MppRetLine redefines MppRetCoding      '
            '*MppPayDefaults&      redefines MppRetLine    '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MppPaySched() As Char 'PIC X(6)       '
            ''' <summary>
            ''' The redefines notes name overlays of the flat record. Here the fields follow one
            ''' another, so each one occupies its own bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MppProfile() As Char 'PIC X(6)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppDeduction_1() As Char '    Deductions&  PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppDeduction_2() As Char '    Deductions&  PIC X(4)       '
            ''' <summary>
            ''' Pic 9(8) is kept as eight characters of digits, not as a number, and is passed
            ''' through unconverted.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppOtRate_1() As Char 'PIC 9(8)     '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppOtRate_2() As Char 'PIC 9(8)     '
            '*MppPayDefaults&^.    redefines MppRetLine    '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MppPayDefaultD() As Char          'pic x
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MppPayDefaultU() As Char          'pic x
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_1() As Char '   Pay Groups  PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_2() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_3() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_4() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_5() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroup_6() As Char 'PIC X(4)       '
            '*MppPayDefaults&^.   redefines MppRetLine     '
            '*MppRetCodings**    redefines MppRetCoding      '
            '*   05 MppRetLine    redefines MppRetCoding
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_1() As Char '    Labor codings PIC X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_2() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_3() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_4() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_5() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupStart_6() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_1() As Char '    Labor codings PIC X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_2() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_3() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_4() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_5() As Char 'PIC X(4)       '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MppGroupEnd_6() As Char 'PIC X(4)       '
            '*MppRetCodings^**     redefines MppRetCoding      '
            '* Audit-File Parameters
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppAuditId() As Char 'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppAuditDate() As Char            'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MppAuditTime() As Char            'PIC X(8)
            '*****************************************************************************************
            'QDBI is a non-structured language so the concept of marshalling memory between
            'structured types does not apply here, which is why . . .
            '*****************************************************************************************

#Region "vb specific code, not required in QDBI or HPe3k"

            'This is a function used by the interfaces in TELTANORNetBaseClasses.  Caution if altering it's behaviour!
            Friend Function AsString() As String
                ' The structure is copied to unmanaged memory and then out to bytes, one byte per
                ' Char. ByteArrayToString turns each byte into one character, so the result is as
                ' long as the marshalled size, 163 under ANSI.
                Try
                    ' This function will copy the a structure into a string so we can write it out
                    ' to a file using any of the File IO methods in.NET
                    ' Get the size of our structure.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' Create a new byte array.
                    Dim byteStructure(Marshal.SizeOf(Me) - 1) As Byte
                    ' Allocate some unmanaged memory to put our structure in.  Again no need for VB specific IntPtr.
                    Dim i As IntPtr = Marshal.AllocHGlobal(structSize)
                    ' Copy our data structure to the unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        ' Copy the data contained in the unmanaged memory to our byte array.
                        Marshal.Copy(i, byteStructure, 0, structSize)
                        ' Now free the memory used by the unmanaged piece so no memory leaks occur.
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    ' Append our byte array data to our outgoing string.
                    Return ByteArrayToString(byteStructure)

                Catch ex As Exception
                    ' The caller gets an ApplicationException holding only the message and stack
                    ' text. The original exception is not attached.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' The ANSI copy of str is read from its start for the structure's size, and characters
            ''' past that are ignored. A new QDBIStruct is returned and Me is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'This function is used to set a value

                    Dim structureSize As Integer = Marshal.SizeOf(Me)

                    'declare an instance of the structure to store the data
                    Dim retStruct As New QDBIStruct
                    ' Allocate some unmanaged memory to put our structure in.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structureSize)))
                    'copy the string data to the structure data
                    retStruct = Marshal.PtrToStructure(i, Me.GetType)


                    'Now free the memory used by the unmanaged piece so no memory leaks occur.
                    Marshal.FreeHGlobal(i)

                    'return the structure
                    Return retStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte to one character. Values above 127 go through the system ANSI
            ''' code page, the same page StringToHGlobalAnsi uses in FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    'set a fixedlength string based on the size of the structure
                    Dim fixedLengthString As String
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)

                    'if the array is empty we will still need to send the correct amount of data to the structure
                    If byteArray Is Nothing Then
                        'usually just one space, this will be used to overwrite the old data
                        fixedLengthString = New String(Space(1), structSize)
                        ' For a Nothing array this returns structSize blanks, e.g. 163 spaces, so
                        ' the written record keeps its full width.
                        Return fixedLengthString
                    End If

                    ' An empty but non-Nothing array skips the blank fill and returns an empty
                    ' string.
                    Dim returnString As New StringBuilder
                    'move the data to a string holder
                    For Each b As Byte In byteArray
                        returnString.Append(Chr(b))
                    Next

                    'convert to a string
                    Return returnString.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, little-endian, with no byte
                    ' order mark. For example, "ABC" becomes 6 bytes, against the one byte per
                    ' character that ByteArrayToString reads.
                    Dim st As New System.Text.UnicodeEncoding()
                    Return st.GetBytes(str)


                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
#End Region

        End Structure
#End Region

    End Structure

End Class
