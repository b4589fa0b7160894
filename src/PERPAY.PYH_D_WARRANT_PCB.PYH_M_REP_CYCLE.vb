' Converts a report-cycle record between its public fields and a fixed-width text record in one of
' two layouts, chosen by a format name: "QDBI" (trimmed, any case) or, for any other name, the HP
' layout. Outbound, AsString copies each field into the matching shared layout structure through
' QSSHPNET helpers; that structure then marshals itself to unmanaged memory and turns every byte
' into one character. Inbound, FromString copies the text to unmanaged ANSI memory, reads it back
' as the layout structure, and converts each fixed-width field into a new record. Both layouts are
' held in shared fields that every call overwrites, and the IMasterfileRetriever members only
' forward to AsString and FromString. The same file also gives the QDBI layout structure of
' PYH_D_WARRANT_PCB its byte and string helpers.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure PYH_D_WARRANT_PCB
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

#Region " Private utility functions used by the structure's message "

            ''' <summary>
            ''' Builds text with one character per byte using Chr, so bytes 65,66 give "AB" and the
            ''' length equals the array length; a Nothing array gives a run of spaces as long as the
            ''' marshaled size of the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), lngSize) '1 for NullByte
                    Else
                        Dim sbTemp As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps values from 128 to 255 through the current ANSI code page,
                            ' so those bytes do not always become the character with the same
                            ' code.
                            sbTemp.Append(Chr(b))
                        Next
                        Return sbTemp.ToString
                    End If
                Catch ex As Exception
                    ' The message box is shown first and a new ApplicationException is then
                    ' thrown; it carries the original message and stack trace as text, not as an
                    ' inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding.GetBytes gives UTF-16 little-endian with no byte-order mark, two
            ''' bytes per character, so "AB" becomes 65,0,66,0.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

    End Structure

    Partial Public Structure PYH_M_REP_CYCLE
        Implements TELTANORNetBase.IMasterfileRetriever

        ' DEVELOPER NOTES:
        '    1. PERPAY.asg has NO definition for PYH_M_REP_CYCLE, but PERPAY.dd says there's a PERPAY.PYH_M_REP_CYCLE
        '         base when PERPAY.mkdd is compiled with no INCLUDES parameter.  This version corresponds to what you
        '         get when you invoke it with "PERPAY.mkdd /includes"

        Public Tag As Object
        ''' <summary>
        ''' Created only by the String constructor; a record built by FromString or by the
        ''' parameterless New holds Nothing here, as does Tag.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' FromString returns records with this left False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Held in 2 characters in the HP layout and in 3 in the QDBI layout.
        ''' </summary>
        Public PyrcDiRepCycle As String
        Public PyrcReportCycle As String
        Public PyrcName As String
        Public PyrcRfu As String
        ''' <summary>
        ''' Held in 4 characters in the HP layout but in 8 in the QDBI layout.
        ''' </summary>
        Public PyrcAuditId As String
        ''' <summary>
        ''' Written as a 4-character COMP field in the HP layout and as an 8-character unsigned
        ''' numeric field in the QDBI layout; the time below is handled the same way.
        ''' </summary>
        Public PyrcAuditDate As Date
        Public PyrcAuditTime As Integer

        ''' <summary>
        ''' Shared scratch copies of the two layouts: every instance and every AsString or
        ''' FromString call uses this one copy, filling it before it is read back.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare its own parameterless Sub New, so the argument only
        ''' selects this constructor and its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region " Public class-independent code "

        ''' <summary>
        ''' Because each marshaled byte becomes one character, the size returned here equals the
        ''' length of the text that AsString produces for the same format name.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the name is trimmed and upper-cased here, so
            ' "qdbi" or " QDBI" also returns the QDBI size of 238 bytes. Anything else returns
            ' the HP size of 106.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Both branches report the failure in a message box and then rethrow, so a
                    ' caller still sees an exception after the dialog is closed.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

#Region " Public class-dependent code "

        ''' <summary>
        ''' Fills the shared layout chosen by the format name from this record's fields and returns
        ''' its marshaled text; the only instance state read is the seven Pyrc fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The same normalisation is used in GetSize and FromString, so all three pick the same
            ' layout for any given name.
            Dim strDFS As String = Trim(UCase(DataFormatString))

            If strDFS = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A Nothing field is written as spaces of the full field width, so the
                        ' record keeps its fixed length.
                        If PyrcDiRepCycle Is Nothing Then
                            .PyrcDiRepCycle = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            ' PadRight only lengthens: "7" becomes "7  ", while a value already
                            ' longer than the width reaches the helper unchanged along with the
                            ' width argument.
                            .PyrcDiRepCycle = QSSHPNET.InflateString(PyrcDiRepCycle.PadRight(3), 3, "0", False)
                        End If
                        If PyrcReportCycle Is Nothing Then
                            .PyrcReportCycle = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            .PyrcReportCycle = QSSHPNET.VBStrToHPStr(PyrcReportCycle.PadRight(12), 12)
                        End If
                        If PyrcName Is Nothing Then
                            .PyrcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        Else
                            .PyrcName = QSSHPNET.VBStrToHPStr(PyrcName.PadRight(30), 30)
                        End If
                        If PyrcRfu Is Nothing Then
                            .PyrcRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        Else
                            .PyrcRfu = QSSHPNET.VBStrToHPStr(PyrcRfu.PadRight(50), 50)
                        End If
                        If PyrcAuditId Is Nothing Then
                            .PyrcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .PyrcAuditId = QSSHPNET.VBStrToHPStr(PyrcAuditId.PadRight(8), 8)
                        End If
                        ' Dates and times go through the unsigned-numeric helpers here, and
                        ' through the COMP helpers in the HP branch.
                        .PyrcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PyrcAuditDate)
                        .PyrcAuditTime = QSSHPNET.VarToHPUnsignedNum(PyrcAuditTime, 8, 0)
                        ' Marshals the structure just filled; a call that changes only some fields
                        ' above would leave earlier values in the shared copy.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Same pattern as the QDBI branch, but the cycle code uses VBStrToHPStr at
                        ' width 2 instead of InflateString at width 3.
                        If PyrcDiRepCycle Is Nothing Then
                            .PyrcDiRepCycle = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .PyrcDiRepCycle = QSSHPNET.VBStrToHPStr(PyrcDiRepCycle.PadRight(2), 2)
                        End If
                        If PyrcReportCycle Is Nothing Then
                            .PyrcReportCycle = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            .PyrcReportCycle = QSSHPNET.VBStrToHPStr(PyrcReportCycle.PadRight(12), 12)
                        End If
                        If PyrcName Is Nothing Then
                            .PyrcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        Else
                            .PyrcName = QSSHPNET.VBStrToHPStr(PyrcName.PadRight(30), 30)
                        End If
                        If PyrcRfu Is Nothing Then
                            .PyrcRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        Else
                            .PyrcRfu = QSSHPNET.VBStrToHPStr(PyrcRfu.PadRight(50), 50)
                        End If
                        ' Audit id is 4 characters wide in this layout.
                        If PyrcAuditId Is Nothing Then
                            .PyrcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .PyrcAuditId = QSSHPNET.VBStrToHPStr(PyrcAuditId.PadRight(4), 4)
                        End If
                        ' The time is passed with 8 and 0, the same arguments that the QDBI branch
                        ' passes to VarToHPUnsignedNum.
                        .PyrcAuditDate = QSSHPNET.VBDateToCOMP(PyrcAuditDate)
                        .PyrcAuditTime = QSSHPNET.VarToCOMP(PyrcAuditTime, 8, 0)
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Expects str in the layout named by DataFormatString and returns a new record; this
        ''' instance's fields are not changed, and only the shared scratch structure is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.PYH_M_REP_CYCLE
            Try
                ' The default structure constructor runs here, not the String one, so Tag and
                ' ExtraData stay Nothing and IsDirty stays False.
                Dim retVal As New PERPAY.PYH_M_REP_CYCLE
                Dim strDFS As String = Trim(UCase(DataFormatString))

                If strDFS = "QDBI" Then
                    ' Replaces the shared QDBI copy with the parsed text; a later AsString call
                    ' fills every field again before marshaling.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' The 3-character QDBI cycle field goes through DeflateString with width
                        ' 2, the HP field width, whereas AsString built it with InflateString at
                        ' width 3.
                        retVal.PyrcDiRepCycle = QSSHPNET.DeflateString(New String(.PyrcDiRepCycle), 2, "0", True)
                        retVal.PyrcReportCycle = QSSHPNET.HPStrToVBStr(New String(.PyrcReportCycle))
                        retVal.PyrcName = QSSHPNET.HPStrToVBStr(New String(.PyrcName))
                        retVal.PyrcRfu = QSSHPNET.HPStrToVBStr(New String(.PyrcRfu))
                        retVal.PyrcAuditId = QSSHPNET.HPStrToVBStr(New String(.PyrcAuditId))
                        ' New String(charArray) turns the 8 fixed characters into text before the
                        ' numeric helper converts them.
                        retVal.PyrcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.PyrcAuditDate))
                        retVal.PyrcAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.PyrcAuditTime))
                    End With
                Else
                    ' The HP branch parses into the shared HP copy and converts with the COMP
                    ' helpers.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        retVal.PyrcDiRepCycle = QSSHPNET.HPStrToVBStr(New String(.PyrcDiRepCycle))
                        retVal.PyrcReportCycle = QSSHPNET.HPStrToVBStr(New String(.PyrcReportCycle))
                        retVal.PyrcName = QSSHPNET.HPStrToVBStr(New String(.PyrcName))
                        retVal.PyrcRfu = QSSHPNET.HPStrToVBStr(New String(.PyrcRfu))
                        retVal.PyrcAuditId = QSSHPNET.HPStrToVBStr(New String(.PyrcAuditId))
                        retVal.PyrcAuditDate = QSSHPNET.COMPToVBDate(New String(.PyrcAuditDate))
                        retVal.PyrcAuditTime = QSSHPNET.COMPToVar(New String(.PyrcAuditTime))
                    End With
                End If
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

#End Region

#Region " For interface IMasterfile"

        ''' <summary>
        ''' Returns AsString for this instance with the same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The record returned by FromString is a structure, so it is boxed when returned as the
        ''' interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

#Region " Structures to hold the data "

        ''' <summary>
        ''' Sequential layout with Pack 1 leaves no padding, and with the Ansi character set each
        ''' Char takes one byte: the cycle code uses bytes 0-1, report cycle 2-13, name 14-43, rfu
        ''' 44-93, audit id 94-97, date 98-101 and time 102-105.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PyrcDiRepCycle() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend PyrcReportCycle() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend PyrcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend PyrcRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PyrcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PyrcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PyrcAuditTime() As Char

            ''' <summary>
            ''' Copies this structure into unmanaged memory in its marshaled form and reads those
            ''' bytes back as text, one character per byte.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' SizeOf(Me) is the marshaled size, 106 here, which is the size of both the
                    ' byte array and the unmanaged buffer.
                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}

                    'Both managed and unmanaged buffers required.
                    Dim ptrBuffer As IntPtr
                    'Allocate unmanaged memory to hold the array.
                    ptrBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(lngSize)

                    'Copy the structure from managed memory to unmanaged memory.
                    Try
                        ' Each char array is written as ANSI bytes at its fixed offset in the
                        ' buffer.
                        Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Marshal.Copy(ptrBuffer, byteArray, 0, lngSize)
                    Finally
                        ' The buffer is freed in Finally, so it is released even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(ptrBuffer)
                    End Try

                    'convert byte array to string
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Inverse of AsString: str is converted to ANSI in unmanaged memory, and that memory
            ''' is read as a new HPStruct, which is returned; Me supplies only its size and type.
            ''' </summary>
            Friend Function FromString(str As String) As PERPAY.PYH_M_REP_CYCLE.HPStruct

                Try

                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    'Both managed and unmanaged buffers required.
                    Dim ptrBuffer As IntPtr

                    'Copy passed-in-string to the unmanaged memory.
                    ptrBuffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngSize)))
                    ' PtrToStructure reads SizeOf(Me) bytes, 106 here, from the ANSI copy of str,
                    ' so a shorter str is first padded with spaces to that many characters.
                    Dim retVal As PERPAY.PYH_M_REP_CYCLE.HPStruct = CType(Marshal.PtrToStructure(ptrBuffer, Me.GetType), PERPAY.PYH_M_REP_CYCLE.HPStruct)
                    ' The unmanaged copy is freed only after PtrToStructure has copied its bytes
                    ' into managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)

                    Return retVal

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

#Region " Private utility functions used by the structure's message "

            ''' <summary>
            ''' Same as the helper in PYH_D_WARRANT_PCB, but a Nothing array yields spaces as long
            ''' as the marshaled size of the shared HP copy, 106 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' AsString always passes a filled array, so this branch is reached only on a
                    ' direct call with Nothing.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), lngSize) '1 for NullByte
                    Else
                        Dim sbTemp As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sbTemp.Append(Chr(b))
                        Next
                        Return sbTemp.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Gives two bytes per character, unlike the one byte per character that the marshaling
            ''' above uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Field order matches the HP layout, but the widths are 3, 12, 30, 50, 8, 8 and 8, so
            ''' the cycle code, audit id, date and time sit at different offsets from those in
            ''' HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend PyrcDiRepCycle() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend PyrcReportCycle() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend PyrcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend PyrcRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PyrcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PyrcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PyrcAuditTime() As Char

            ''' <summary>
            ''' Works like HPStruct.AsString, with the size taken from this wider QDBI layout.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}

                    'Both managed and unmanaged buffers required.
                    Dim ptrBuffer As IntPtr
                    'Allocate unmanaged memory to hold the array.
                    ptrBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(lngSize)

                    'Copy the structure from managed memory to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Marshal.Copy(ptrBuffer, byteArray, 0, lngSize)
                    Finally
                        Marshal.FreeHGlobal(ptrBuffer)
                    End Try

                    'convert byte array to string
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Works like HPStruct.FromString; a shorter str is padded with spaces up to the QDBI
            ''' marshaled size before being copied.
            ''' </summary>
            Friend Function FromString(str As String) As PERPAY.PYH_M_REP_CYCLE.QDBIStruct

                Try

                    Dim lngSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    'Both managed and unmanaged buffers required.
                    Dim ptrBuffer As IntPtr

                    'Copy passed-in-string to the unmanaged memory.
                    ptrBuffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngSize)))
                    ' PtrToStructure returns a boxed copy, and CType unboxes it into the returned
                    ' value.
                    Dim retVal As PERPAY.PYH_M_REP_CYCLE.QDBIStruct = CType(Marshal.PtrToStructure(ptrBuffer, Me.GetType), PERPAY.PYH_M_REP_CYCLE.QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)

                    Return retVal

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

    End Structure

End Class
