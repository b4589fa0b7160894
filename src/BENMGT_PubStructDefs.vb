' Converts a benefit FTE table record between a 360-character fixed-width text line and a
' structure of fixed-size character fields, using interop marshaling as the bridge. The interface
' methods pass conversion on to the structure's own AsString and FromString together with a format
' string. Inside the nested HPStruct, AsString marshals the fields into unmanaged memory and turns
' each byte into one character. FromString pads the text to the structure size, writes it out as
' ANSI bytes and reads the fields back from that memory. Every helper shows a message box and then
' throws an ApplicationException carrying the caught message and stack trace.
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANORBaseStructs
Imports QSSDBFileTypes


Partial Public Class BENMGT

    ''' <summary>
    ''' Default class for <see cref="M_BEN_FTE_TBL"/>
    ''' </summary>
    Partial Structure M_BEN_FTE_TBL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Methods & Functions"

#Region "Interface Methods"

        ''' <summary>
        ''' Parses the text through this structure's FromString using the given format string, then
        ''' casts the result to the retriever interface so callers can treat every masterfile record
        ''' type the same way.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
        End Function


        ''' <summary>
        ''' Builds the text from the current instance through AsString with the given format string;
        ''' the obj argument plays no part in the result.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

#End Region

#Region "Instance Methods"

        'Structure internal for HP38 compliance ONLY
        Private Structure HPStruct
            ''' <summary>
            ''' The five 2-character fields at the head take offsets 0 to 9, then Plan, Level and
            ''' DateStart take 4 characters each at offsets 10 to 21. The SizeConst values across
            ''' all fields add up to 360, which is the width that AsString produces and FromString
            ''' expects.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftBuNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftAllocOpt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftAllocExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftPlan() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftEmpxAmtFlag() As Char
            ''' <summary>
            ''' The 20 low-bound entries run from offset 24 to 103, 4 characters each; for example,
            ''' entry 3 starts at 24 + 2 × 4 = 32.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteLo_20() As Char
            ''' <summary>
            ''' The 20 high-bound entries follow at offsets 104 to 183, so entry n starts at 100 +
            ''' 4n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenFteHi_20() As Char
            ''' <summary>
            ''' The 20 employee amount entries take offsets 184 to 263.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmpeAmt_20() As Char
            ''' <summary>
            ''' The 20 employer amount entries take offsets 264 to 343.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftBenEmprAmt_20() As Char
            ''' <summary>
            ''' The two 2-character flags sit at offsets 344 and 346.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftRfuFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BftRfuFlag4() As Char
            ''' <summary>
            ''' The audit date, time and id occupy the last 12 characters, at offsets 348, 352 and
            ''' 356, which ends the record at 360.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BftAuditId() As Char

            ''' <summary>
            ''' Produces one text character per marshaled byte, so the string length equals
            ''' Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is taken from the marshaled layout rather than from the managed
                    ' arrays, so each field contributes exactly its SizeConst, whatever the length
                    ' of the array it holds.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr lays out the char arrays as fixed-size ANSI byte runs in
                        ' field declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the unmanaged block into a managed buffer so the memory can be
                        ' released before the text is built.
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Runs in the Finally block, so the unmanaged block is released even if
                        ' the marshal or the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' Every failure is shown to the user first and then rethrown, so callers still
                    ' see an exception after the dialog is dismissed.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from the text; the instance the method is called on
            ''' supplies only its type and size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' Pads shorter text with spaces up to the structure size. "ABC", for example,
                    ' becomes 360 characters, so BftDist reads "AB", BftBuNo reads "C " and every
                    ' later field reads spaces. Text longer than 360 characters is not cut, but
                    ' only its first 360 bytes are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Reads the fields back in declaration order from the ANSI bytes, mirroring
                    ' the layout that AsString writes.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim result As HPStruct = CType(obj, HPStruct)
                    ' The block must be freed only after PtrToStructure has copied the data into
                    ' managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to a character with Chr, which uses the current ANSI code page, so
            ''' bytes 65 and 32 give "A ".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' This size is used only for the Nothing case below, which returns a string of
                    ' that many spaces.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A missing array yields an all-blank record instead of an empty string, which
                    ' keeps the fixed width.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim builder As New StringBuilder()
                    For Each value As Byte In byteArray
                        builder.Append(Chr(value))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, which gives two bytes per character; "AB" becomes
            ''' 65, 0, 66, 0. It is therefore not the inverse of ByteArrayToString, which reads one
            ''' byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' GetBytes writes no byte-order mark, so the result is exactly twice the
                    ' string length.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

#End Region

#End Region

    End Structure

End Class
