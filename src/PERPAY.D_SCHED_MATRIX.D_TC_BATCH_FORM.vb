' Defines two nested structures of the partial class PERPAY. The first is a fixed-width text
' record inside D_SCHED_MATRIX that converts to and from a string through unmanaged memory. The
' second, D_TC_BATCH_FORM, holds host fields and reports the byte size of one of two record
' layouts. AsString copies the record into an AllocHGlobal buffer, then into a byte array, then
' into text. FromString goes the other way, from an ANSI buffer of the text to a new record. Every
' conversion and size lookup shows any error in a message box and then rethrows it as an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text


Partial Public Class PERPAY

#Region "Overloaded Classes"

    Partial Public Structure D_SCHED_MATRIX
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "QDBI code"

        ''' <summary>
        ''' Fixed-width record whose fields are character arrays of set lengths, laid out in
        ''' declaration order. With ANSI marshalling, the default for a Visual Basic structure, each
        ''' Char takes one byte, so the fields add up to 841 bytes.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' The eight leading fields take 3+4+2+2+4+1+1+8 = 25 characters, so Amount_1 begins at
            ''' offset 25.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend SsDiNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SsYrNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsModelNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SsRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend IncrementType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RangeIncType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IncrementPercent() As Char
            '    T7042B.C______    _________1_________2_________3_________4 23042B.C
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_1() As Char
            ''' <summary>
            ''' Each of the thirty amounts is 12 characters wide, so the block spans offsets 25 to
            ''' 384 and Amount_30 begins at 25 + 29 × 12 = 373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Amount_30() As Char

            ''' <summary>
            ''' RangeNo sits at offset 385 and RangeIncDollar at 389, which ends this part of the
            ''' record at offset 396.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RangeIncDollar() As Char

            '    T70307.E______    _________1_________2_________3_________4 23  42B.E
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_1() As Char
            ''' <summary>
            ''' The thirty 7-character InserviceUnits fields start at offset 397 and fill 210
            ''' characters, ending at offset 606.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend InserviceUnits_30() As Char
            '    T70308.F______    _________1_________2_________3_________4 23  42B.F
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_1() As Char
            ''' <summary>
            ''' The CollegeUnits fields repeat the same 7-character width, starting at offset 607
            ''' and ending at offset 816.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend CollegeUnits_30() As Char

            ''' <summary>
            ''' The three 8-character audit fields close the record at offsets 817 to 840. Changing
            ''' any width or order above shifts every later offset and changes the length that
            ''' Marshal.SizeOf reports.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Turns the structure into text by marshalling it into an unmanaged buffer, copying
            ''' that buffer into a byte array and mapping each byte to one character. The result is
            ''' exactly one record long, 841 characters.
            ''' </summary>
            Friend Function AsString() As String
                ' Returns the structure as a string.
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is the size minus one, so the array has exactly nStructSize
                    ' elements for Marshal.Copy to fill.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' Allocate the remote memory block.
                    Dim _buffer As IntPtr
                    _buffer = Marshal.AllocHGlobal(nStructSize)
                    ' Copy the struct to unmanaged memory.
                    Try
                        ' StructureToPtr writes each Char array as its fixed number of bytes. The
                        ' Finally block frees the buffer whether or not either copy succeeds.
                        Marshal.StructureToPtr(Me, _buffer, True)
                        Marshal.Copy(_buffer, byteArray, 0, nStructSize)
                        ' free the allocated memory
                    Finally
                        Marshal.FreeHGlobal(_buffer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure is first shown in a message box, which waits for the user. It is
                    ' then rethrown as an ApplicationException carrying the same message and stack
                    ' text, so callers still receive the error.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from the text and leaves the instance it is called on
            ''' unchanged. A shorter text is first padded with spaces to one full record, because
            ''' PtrToStructure reads the whole structure size from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' populates structure from string.
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    ' Allocate the remote memory block.
                    Dim _buffer As IntPtr
                    ' Padding applies only to shorter text: "ABC" becomes "ABC" followed by 838
                    ' spaces. Text longer than 841 characters is passed whole, and only its first
                    ' 841 bytes are read. StringToHGlobalAnsi writes one byte per character, which
                    ' matches the field layout.
                    _buffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nStructSize)))

                    Dim oret As Object
                    ' PtrToStructure builds a boxed value of the type of Me from the buffer, and
                    ' the CType below unboxes it. The buffer is freed only after that copy has
                    ' been made.
                    oret = Marshal.PtrToStructure(_buffer, Me.[GetType]())
                    ' free the allocated memory
                    Marshal.FreeHGlobal(_buffer)
                    Return CType(oret, QDBIStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte through Chr, which uses the current code page for values above 127,
            ''' so the string has one character per byte in the same order. A Nothing array returns
            ''' a string of spaces as long as the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' helper function to convert byte array to string
                Try
                    Dim numBytes As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), numBytes)
                    End If
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s += Chr(b).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so a full
            ''' 841-character record gives 1682 bytes. This differs from the one-byte-per-character
            ''' layout that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' helper function to convert string to Byte array
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure     ' QDBI

#End Region

    End Structure ' D_SCHED_MATRIX

#Region "Host data structure code"

    Partial Public Structure D_TC_BATCH_FORM
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are Nothing in a default-constructed value; only the String
        ''' constructor creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TcfDiSsn As String
        Public TcfSsn0 As Integer
        Public TcfSsn As Integer
        Public TcfDiSsn2 As String
        Public TcfSsn02 As Integer
        Public TcfSsn2 As Integer
        Public TcfRefYear As String
        Public TcfNo As String
        Public TcfSite As String
        Public TcfDiSsn3 As String
        Public TcfRefYear3 As String
        Public TcfFormNo As Integer
        Public TcfAcctclass As String
        Public TcfFormSeqNoX As String
        Public TcfPppSeqNo As String
        Public TcfPpaSeqNo As String
        Public TcfAuditId As String
        Public TcfAuditDate As DateTime
        Public TcfAuditTime As Integer

        ''' <summary>
        ''' Shared template instances, created once for the type, that GetSize measures with
        ''' Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless constructor, so the
        ''' parameter lets this constructor run the initialization, and its value is ignored. After
        ''' this constructor, Tag holds a new Object and ExtraData an empty dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of the chosen layout. For example, " qdbi " trims and
        ''' upper-cases to "QDBI" and selects the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other
            ' value, including Nothing or an empty string, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two branches use different labels in their error text, GetSizeQDBI and
                    ' GetSizeMPE, which shows which layout failed to be measured.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure   'D_TC_BATCH_FORM

#End Region

#End Region

End Class
