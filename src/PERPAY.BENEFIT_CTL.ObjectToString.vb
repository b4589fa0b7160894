' Converts a BENEFIT_CTL record between a structured form and a fixed-width string of 214
' characters, to serve the IMasterfileRetriever interface. The nested HPStruct defines the byte
' layout: a two-character key, one hundred one-character fields, twelve eight-character fields and
' four four-character trailing fields, written in declaration order with one ANSI byte per
' character. AsString marshals an HPStruct into unmanaged memory, copies the bytes out and turns
' each byte into one character. FromString goes the other way: it writes a padded string as ANSI
' bytes and reads the structure back from them. Each of the four HPStruct helpers catches any
' exception, shows it in a message box and rethrows it as an ApplicationException that carries the
' original message and stack trace.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.Databases.CCLKTRL
Imports LorroZo.Databases.FLEX
Imports LorroZo.Databases.IPAYMSTR
Imports LorroZo.Databases.OLD
Imports LorroZo.Databases.PERMSTR
Imports LorroZo.Databases.VacationRusSch

Partial Public Class PERPAY

	Partial Public Structure BENEFIT_CTL
		Implements IMasterfileRetriever

        ''' <summary>
        ''' Delegates to the BENEFIT_CTL member AsString that takes the caller's format string, not
        ''' to the parameterless HPStruct.AsString declared below, which the nested structure's
        ''' scope keeps separate.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parsing is handed to the two-argument FromString of BENEFIT_CTL, not to
        ''' HPStruct.FromString, which takes only the string and returns an HPStruct rather than an
        ''' IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


		''' <summary>
		''' Sequential layout with the Ansi CharSet marshals each Char as a single byte, in
		''' declaration order and with no gaps between these char arrays. The field order and the
		''' sizeconst values therefore fix every byte offset in the record. Reordering or resizing
		''' any field shifts all the fields after it and changes the 214-byte width that FromString
		''' pads to.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
		Private Structure HPStruct 
    		''' <summary>
    		''' Key occupies bytes 0 and 1 of the marshaled record.
    		''' </summary>
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Key() As Char
    		''' <summary>
    		''' DiSig_1 through DiSig_100 hold one character each and occupy bytes 2 through 101 in
    		''' numeric order, so DiSig_n sits at byte n + 1.
    		''' </summary>
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_1() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_2() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_3() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_4() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_5() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_6() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_7() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_8() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_9() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_10() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_11() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_12() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_13() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_14() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_15() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_16() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_17() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_18() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_19() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_20() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_21() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_22() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_23() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_24() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_25() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_26() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_27() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_28() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_29() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_30() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_31() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_32() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_33() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_34() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_35() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_36() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_37() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_38() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_39() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_40() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_41() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_42() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_43() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_44() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_45() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_46() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_47() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_48() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_49() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_50() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_51() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_52() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_53() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_54() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_55() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_56() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_57() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_58() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_59() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_60() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_61() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_62() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_63() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_64() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_65() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_66() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_67() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_68() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_69() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_70() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_71() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_72() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_73() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_74() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_75() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_76() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_77() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_78() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_79() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_80() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_81() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_82() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_83() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_84() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_85() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_86() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_87() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_88() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_89() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_90() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_91() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_92() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_93() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_94() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_95() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_96() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_97() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_98() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_99() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiSig_100() As Char
    		''' <summary>
    		''' Bcname_1 through Bcname_12 are eight characters each, 96 bytes in all, covering
    		''' bytes 102 through 197. For example, Bcname_3 starts at 102 + 2 × 8 = 118 and ends at
    		''' 125.
    		''' </summary>
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_1() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_2() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_3() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_4() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_5() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_6() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_7() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_8() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_9() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_10() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_11() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Bcname_12() As Char
    		''' <summary>
    		''' Filler takes bytes 198 to 201, and the three audit fields after it fill 202 to 213.
    		''' That brings the total to 2 + 100 + 96 + 16 = 214 bytes.
    		''' </summary>
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Filler() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
    		<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char
    		''' <summary>
    		''' Returns the record with one character per marshaled byte, so the string's length
    		''' equals Marshal.SizeOf of the structure (214), the same width FromString expects to
    		''' read.
    		''' </summary>
    		Friend Function AsString() As String
                Try
                    Dim lSize As Integer
                    Dim byteArray() As Byte
                    Dim ptrItem As IntPtr
                    ' The size comes from the marshaled layout, not from the managed array sizes,
                    ' so it is the ANSI byte width of the record.
                    lSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    ' The unmanaged buffer is only scratch space for the conversion. The inner
                    ' Finally frees it whether marshaling or the copy succeeds or throws.
                    ptrItem = Marshal.AllocHGlobal(lSize)
                    Try
                        ' StructureToPtr writes each char array into the buffer as ANSI bytes at
                        ' its layout offset.
                        Marshal.StructureToPtr(Me, ptrItem, True)
                        ' The bytes are copied back into managed memory so the buffer can be
                        ' released before the string is built.
                        Marshal.Copy(ptrItem, byteArray, 0, lSize)
                    Finally
                        Marshal.FreeHGlobal(ptrItem)
                    End Try
                    ' byteArray was sized by ReDim above, so it is never Nothing here, and
                    ' ByteArrayToString takes its byte-by-byte branch.
                    AsString = ByteArrayToString(byteArray)
    		Catch ex As Exception
                    ' The failure is shown to the user before it is rethrown. A caller therefore
                    ' sees a dialog, then an ApplicationException whose text embeds the original
                    ' message and stack trace. The original exception is not attached as an
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
    		End Try
            End Function

    	''' <summary>
    	''' Builds an HPStruct from a record string. For example, passing "AB" pads it to "AB"
    	''' followed by 212 spaces, so Key becomes "AB" and every other field is spaces. PadRight
    	''' never shortens a string, so for input longer than 214 characters only the first 214
    	''' bytes are read into fields and the rest is ignored.
    	''' </summary>
    	Friend Function FromString(ByVal str As String) As HPStruct
        	Try
            	    Dim lSize As Integer
                    Dim ptrItem As IntPtr

                    ' Me is an HPStruct, so lSize is the same 214-byte record width that AsString
                    ' produces.
                    lSize = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes with a terminating null. Fields are
                    ' read from the start of this buffer, so a shorter string is first padded with
                    ' spaces to the full record width of 214 characters.
                    ptrItem = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                    Dim tempObject As Object
                    ' PtrToStructure builds a new HPStruct and copies the buffer's bytes into
                    ' fresh char arrays, so the new value no longer depends on the unmanaged
                    ' buffer.
                    tempObject = Marshal.PtrToStructure(ptrItem, Me.GetType())
                    ' A Nothing input reaches PtrToStructure as a zero pointer from
                    ' StringToHGlobalAnsi, and PtrToStructure then returns Nothing. In that case
                    ' the function returns a default HPStruct whose arrays are all Nothing.
                    FromString = If(tempObject Is Nothing, Nothing, CType(tempObject, HPStruct))
                    ' Freeing here is possible because the structure was already copied out. For a
                    ' Nothing input the pointer is zero, and FreeHGlobal does nothing with it.
                    Marshal.FreeHGlobal(ptrItem)
            	Catch ex As Exception
                    ' Uses the same report-then-rethrow handling as AsString, with the method name
                    ' changed in the text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        	End Try
    	End Function

    	''' <summary>
    	''' Maps each byte to Chr(b) and appends the result, so the output always has exactly as
    	''' many characters as there are bytes. Bytes below 128 become the matching ASCII character,
    	''' and higher bytes are decoded through the current ANSI code page.
    	''' </summary>
    	Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String 
        	Try
            	Dim lLen As Integer

            	' lLen sets the width of the fallback string from Marshal.SizeOf of sHPInt. It is
            	' read only when byteArray is Nothing.
            	lLen = Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    ' With Option Strict Off, the one-space string from Space(1) converts to a
                    ' single space Char, so this returns lLen spaces as a blank record.
                    Return New String(Space(1), lLen)
                Else
                    Dim chars As New System.Text.StringBuilder
                    ' Each byte is converted independently, so the character at position n always
                    ' comes from byte n, which keeps field offsets identical between the bytes and
                    ' the string.
                    For Each b As Byte In byteArray
                        chars.Append(Chr(b))
                    Next
                    Return chars.ToString
                End If

        	Catch ex As Exception
            	MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            	Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        	End Try
    	End Function

    	''' <summary>
    	''' Encodes through UnicodeEncoding as UTF-16, two bytes per character with no byte order
    	''' mark, so "AB" gives 4 bytes. That width differs from the one-byte-per-character form
    	''' that ByteArrayToString reads.
    	''' </summary>
    	Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        	Try
            	Dim encoding As New System.Text.UnicodeEncoding
            	' A Nothing string makes GetBytes throw, and the Catch below turns that into an
            	' ApplicationException after showing the message box.
            	Return encoding.GetBytes(str)
        	Catch ex As Exception
            	MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            	Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        	End Try
    	End Function

        End Structure

	End Structure

End Class
