' Converts payroll save-report records between their in-memory VB form and fixed-width text
' records. The format string picks one of two layouts: "QDBI", or MPE/XL for any other value.
' PYH_D_SAVE_REP.AsString copies each public field, padded or converted, into a Shared marshalling
' structure for the chosen layout and then calls that structure's AsString. GetSize reports the
' marshalled byte length of the same shared structure. The nested HPStruct and QDBIStruct inside
' PYH_D_PAY_REP marshal a structure to unmanaged memory and read it back as text, and their
' FromString methods run the other way, from text to structure.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    ' Internal Structure for this master file.
    Partial Public Structure PYH_D_PAY_REP
        Implements IMasterfileRetriever

        'define internals for return structures via HP and for QDBI structures
        Private Structure HPStruct
            'PHNET DB
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PyprDiNo As Char()
            ''' <summary>
            ''' Together with PyprDiNo above, the SizeConst widths add up to 96 characters
            ''' (2+6+4+4+2+12+4+50+4+4+4). That is the record length AsString produces and
            ''' FromString reads.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PyprPayName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprDateEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PyprDiRepCycle As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PyprReportCycle As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PyprRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprAuditTime As Char()

            ''' <summary>
            ''' Marshals this structure into a freshly allocated unmanaged block, copies that block
            ''' into a byte array of the same size, and turns each byte into one character. The
            ''' returned string therefore has exactly Marshal.SizeOf(Me) characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRtn As String

                Dim formattedStream() As Byte 'needs to be redefined
                Dim iSize As Integer
                Dim intPtr As IntPtr
                Try
                    ' SizeOf measures the unmanaged, marshalled layout defined by the MarshalAs
                    ' attributes, not the managed size of the Char array references.
                    iSize = Marshal.SizeOf(Me)
                    ReDim formattedStream(Marshal.SizeOf(Me) - 1)
                    intPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' The block is written first and only then copied out, so the byte array
                        ' mirrors the unmanaged layout field by field in declaration order.
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, formattedStream, 0, iSize)
                    Finally
                        ' The Finally releases the unmanaged block even when StructureToPtr or
                        ' Copy throws, before the outer Catch reports the error.
                        Marshal.FreeHGlobal(intPtr)
                    End Try
                    sRtn = ByteArrayToString(formattedStream)
                    Return sRtn
                Catch ex As Exception
                    ' Errors are shown in a message box and then rethrown as ApplicationException
                    ' carrying the message and stack text. The original exception is not attached
                    ' as InnerException, so callers only get this text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI copy of str, so a
            ''' shorter str is first padded with spaces to that many characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Builds and returns a new structure from the text. Me only supplies the size and
                ' the runtime type, and its own fields are left unchanged.
                Dim thisstruct As HPStruct
                Dim iSize As Integer
                Dim intPtr As IntPtr
                Try
                    iSize = Marshal.SizeOf(Me)
                    ' For example, "AB" becomes "AB" followed by 94 spaces for the 96-character
                    ' layout. A longer string is passed whole, and only its first SizeOf bytes are
                    ' read into the fields.
                    intPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure returns Object, so this assignment relies on VB's implicit
                    ' conversion to unbox it into thisstruct.
                    thisstruct = Marshal.PtrToStructure(intPtr, Me.GetType)
                    ' The unmanaged copy can be freed right away because PtrToStructure has
                    ' already copied the bytes into the managed Char arrays of thisstruct.
                    Marshal.FreeHGlobal(intPtr)
                    Return thisstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to characters one for one, so the resulting string is as long as the
            ''' array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ASCIIstring As New StringBuilder
                Dim iEle As Integer
                Try
                    'get the size of the sHPInt
                    iEle = Marshal.SizeOf(sHPInt)
                    'make sure they are not sending an empty struct...
                    'check for null
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as the shared
                        ' template's marshalled size, so callers still get a full-width record.
                        Return New String(CChar(Space(1)), iEle)
                    End If
                    'convert structure to the filestream
                    For Each bytEntry As Byte In byteArray
                        ' Chr turns each byte value into one character, preserving the byte count
                        ' and position of every field.
                        ASCIIstring.Append(Chr(bytEntry))
                    Next
                    Return ASCIIstring.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so "AB" becomes 4 bytes. This is
            ''' not the inverse of ByteArrayToString, which uses one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure 'def


        ''' <summary>
        ''' The QDBI layout's widths add up to 115 characters (3+6+8+8+12+4+50+8+8+8). It has no
        ''' PyprDiRepCycle field, and its date and audit fields are wider than in HPStruct.
        ''' </summary>
        Private Structure QDBIStruct
            'PHNET DB
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PyprDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PyprPayName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyprDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyprDateEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PyprReportCycle As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PyprType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PyprRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyprAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyprAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyprAuditTime As Char()

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, producing a string of this layout's
            ''' marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRtn As String

                Dim formattedStream() As Byte 'needs to be redefined
                Dim iSize As Integer
                Dim intPtr As IntPtr
                Try
                    iSize = Marshal.SizeOf(Me)
                    ReDim formattedStream(Marshal.SizeOf(Me) - 1)
                    intPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, formattedStream, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try
                    sRtn = ByteArrayToString(formattedStream)
                    Return sRtn
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' As in HPStruct.FromString, a shorter str is first padded with spaces to
            ''' Marshal.SizeOf(Me) characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim thisstruct As QDBIStruct
                Dim iSize As Integer
                Dim intPtr As IntPtr
                Try
                    iSize = Marshal.SizeOf(Me)
                    ' As in HPStruct, short input is padded with spaces, so "AB" becomes a
                    ' 115-character string with 113 trailing spaces.
                    intPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    thisstruct = Marshal.PtrToStructure(intPtr, Me.GetType)
                    Marshal.FreeHGlobal(intPtr)
                    Return thisstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The only difference from HPStruct's version is that the fallback width for a Nothing
            ''' array comes from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ASCIIstring As New StringBuilder
                Dim iEle As Integer
                Try
                    'get the size of the sQDBIInt
                    iEle = Marshal.SizeOf(sQDBIInt)
                    'make sure they are not sending an empty struct...
                    'check for null
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iEle)
                    End If
                    'convert structure to the filestream
                    For Each bytEntry As Byte In byteArray
                        ASCIIstring.Append(Chr(bytEntry))
                    Next
                    Return ASCIIstring.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Gives the same two-bytes-per-character UTF-16 output as HPStruct.StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure 'def

    End Structure 'PYH_D_PAY_REP

    Partial Public Structure PYH_D_SAVE_REP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are only created by New(dummy). A structure declared without that
        ''' constructor has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PysrSaveId As String
        Public PysrDiRepCycle As String
        Public PysrReportCycle As String
        Public PysrDiPayName As String
        Public PysrPayName As String
        ''' <summary>
        ''' Date fields are converted differently per layout in AsString. A Date never assigned
        ''' keeps the VB default of 1 January 0001.
        ''' </summary>
        Public PysrDatePaid As Date
        Public PysrType As String
        Public PysrRfu As String
        Public PysrAuditId As String
        Public PysrAuditDate As Date
        ''' <summary>
        ''' The audit time is an Integer, passed to both numeric converters with width 8 and 0 as
        ''' the remaining argument.
        ''' </summary>
        Public PysrAuditTime As Integer

        ''' <summary>
        ''' These Shared templates exist once for the type, not per instance. AsString overwrites
        ''' the fields it sets on each call before serialising, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor here, so the otherwise unused
        ''' dummy argument lets callers get Tag and ExtraData initialised.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of the template for the chosen layout. The nested
        ''' AsString methods above show this is the character count a marshal-and-copy AsString
        ''' produces for a layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This test trims and uppercases the format first, as AsString does, so lower
            ' case or padded "QDBI" passes it. Any other text falls through to the MPE/XL
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'assume MPE/XL
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The format is normalised once, so "qdbi " and "QDBI" both select the QDBI branch.
            Dim uFormatString As String = Trim(UCase(DataFormatString))
            Dim sRetVal As String
            If uFormatString = "QDBI" Then
                Try
                    ' Fields are written into the shared template, not a local copy. Its values
                    ' persist until the next AsString call replaces them.
                    With sQDBIInt
                        ' Each Nothing string is replaced with spaces of the field width, so the
                        ' converter always receives a value of at least that width.
                        If Not PysrSaveId Is Nothing Then
                            ' For example, "S1" is padded to "S1" plus six spaces (8 characters).
                            ' PadRight never shortens, so a longer value reaches VBStrToHPStr at
                            ' its full length.
                            .PysrSaveId = VBStrToHPStr(PysrSaveId.PadRight(8), 8)
                        Else
                            .PysrSaveId = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not PysrDiRepCycle Is Nothing Then
                            ' Unlike the other text fields, this one goes through InflateString
                            ' with "0" and False. "7" is first padded to "7" plus two spaces and
                            ' then handed over with width 3.
                            .PysrDiRepCycle = InflateString(PysrDiRepCycle.PadRight(3), 3, "0", False)
                        Else
                            .PysrDiRepCycle = InflateString(Space(3), 3, "0", False)
                        End If
                        If Not PysrReportCycle Is Nothing Then
                            .PysrReportCycle = VBStrToHPStr(PysrReportCycle.PadRight(12), 12)
                        Else
                            .PysrReportCycle = VBStrToHPStr(Space(12), 12)
                        End If
                        ' The QDBI branch writes no PysrDiPayName, so that field only appears in
                        ' the MPE/XL record.
                        If Not PysrPayName Is Nothing Then
                            .PysrPayName = VBStrToHPStr(PysrPayName.PadRight(6), 6)
                        Else
                            .PysrPayName = VBStrToHPStr(Space(6), 6)
                        End If
                        ' QDBI dates use VBDateToHPUnsignedNum, whereas the MPE/XL branch uses
                        ' VBDateToCOMP for the same fields.
                        .PysrDatePaid = VBDateToHPUnsignedNum(PysrDatePaid)
                        If Not PysrType Is Nothing Then
                            .PysrType = VBStrToHPStr(PysrType.PadRight(4), 4)
                        Else
                            .PysrType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PysrRfu Is Nothing Then
                            .PysrRfu = VBStrToHPStr(PysrRfu.PadRight(50), 50)
                        Else
                            .PysrRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        If Not PysrAuditId Is Nothing Then
                            .PysrAuditId = VBStrToHPStr(PysrAuditId.PadRight(8), 8)
                        Else
                            .PysrAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .PysrAuditDate = VBDateToHPUnsignedNum(PysrAuditDate)
                        ' The Integer audit time is converted as an unsigned number of width 8,
                        ' matching the COMP call in the other branch except for the converter.
                        .PysrAuditTime = VarToHPUnsignedNum(PysrAuditTime, 8, 0)
                    End With
                    ' Serialising happens only after every field above is set, so the string
                    ' reflects this instance's values.
                    sRetVal = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'assume MPE/XL
                Try
                    ' The MPE/XL widths are narrower than QDBI for the save id (6 against 8), the
                    ' rep cycle (2 against 3) and the audit id (4 against 4 plus 4). This branch
                    ' also adds the 2-character PysrDiPayName.
                    With sHPInt
                        If Not PysrSaveId Is Nothing Then
                            .PysrSaveId = VBStrToHPStr(PysrSaveId.PadRight(6), 6)
                        Else
                            .PysrSaveId = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PysrDiRepCycle Is Nothing Then
                            ' Here the rep cycle is a plain 2-character text field, without the
                            ' "0" inflation used in the QDBI branch.
                            .PysrDiRepCycle = VBStrToHPStr(PysrDiRepCycle.PadRight(2), 2)
                        Else
                            .PysrDiRepCycle = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PysrReportCycle Is Nothing Then
                            .PysrReportCycle = VBStrToHPStr(PysrReportCycle.PadRight(12), 12)
                        Else
                            .PysrReportCycle = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not PysrDiPayName Is Nothing Then
                            .PysrDiPayName = VBStrToHPStr(PysrDiPayName.PadRight(2), 2)
                        Else
                            .PysrDiPayName = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PysrPayName Is Nothing Then
                            .PysrPayName = VBStrToHPStr(PysrPayName.PadRight(6), 6)
                        Else
                            .PysrPayName = VBStrToHPStr(Space(6), 6)
                        End If
                        ' Dates in this layout go through VBDateToCOMP.
                        .PysrDatePaid = VBDateToCOMP(PysrDatePaid)
                        If Not PysrType Is Nothing Then
                            .PysrType = VBStrToHPStr(PysrType.PadRight(4), 4)
                        Else
                            .PysrType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PysrRfu Is Nothing Then
                            .PysrRfu = VBStrToHPStr(PysrRfu.PadRight(50), 50)
                        Else
                            .PysrRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        If Not PysrAuditId Is Nothing Then
                            .PysrAuditId = VBStrToHPStr(PysrAuditId.PadRight(4), 4)
                        Else
                            .PysrAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .PysrAuditDate = VBDateToCOMP(PysrAuditDate)
                        ' The audit time uses the same width 8 and 0 arguments as in the QDBI
                        ' branch, but converts to COMP.
                        .PysrAuditTime = VarToCOMP(PysrAuditTime, 8, 0)
                    End With
                    ' The string comes from the MPE/XL template filled just above, so its length
                    ' follows that layout's marshalled size.
                    sRetVal = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Both branches either assign sRetVal or throw, so the value is never returned
            ' unassigned.
            Return sRetVal
        End Function

    End Structure

End Class
