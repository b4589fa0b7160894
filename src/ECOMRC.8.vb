' Converts fixed-width text records to and from structures, for an HP layout (the default) and a
' QDBI layout chosen by a format string. D_ECOM_USER_XREF.FromString picks one of two private
' layout structures, marshals the padded input string into it through unmanaged memory, and then
' converts each fixed-length Char array into a public field with the shared conversion helpers.
' The parsed layout instance is stored in a shared field and read back at once, so each call
' overwrites what the previous call left there. The IMasterfileRetriever methods route into this
' parsing and into AsString. M_ECOM_ID_MASTER adds public fields, a constructor that sets up Tag
' and ExtraData, and GetSize, which reports the marshaled width of the chosen layout.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class ECOMRC


    Partial Public Structure D_ECOM_USER_XREF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Converts a byte array into a structure of type D_ECOM_USER_XREF using the HP 
        ''' representation of the byte array
        ''' </summary>
        ''' <param name="str">Byte array sent to method as a string representation</param>
        ''' <param name="DataFormatString"> Empty String for HP and "QDBI" for QDBI</param>
        ''' <returns>D_ECOM_USER_XREF structure.</returns>
        '''<Remarks>No Remarks.</Remarks>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ECOM_USER_XREF

            ' Any failure in the nested layout readers or the converters lands in the Catch below.
            ' A failure inside HPStruct.FromString or QDBIStruct.FromString therefore shows two
            ' message boxes and wraps the error text twice.
            Try
                ' The result starts from a fresh structure, so no field values carry over from Me;
                ' Me itself is not changed by this method.
                Dim ret As D_ECOM_USER_XREF = New D_ECOM_USER_XREF(Nothing)
                ' Trimming and upper-casing make "qdbi" or " QDBI " select the QDBI layout; every
                ' other value falls to the HP branch.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed 145-byte layout is written into the shared field sQDBIInt,
                        ' which all instances share, and each field below is read back from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ret.EcuxId = HPStrToVBStr(New String(sQDBIInt.EcuxId))
                        ' The QDBI layout has no EcuxId2 field, so EcuxId2 is filled from the same
                        ' 8-character EcuxId as the line above; in the HP branch the two come from
                        ' separate fields.
                        ret.EcuxId2 = HPStrToVBStr(New String(sQDBIInt.EcuxId))
                        ret.EcuxUser = HPStrToVBStr(New String(sQDBIInt.EcuxUser))
                        ret.EcuxUserName = HPStrToVBStr(New String(sQDBIInt.EcuxUserName))
                        ret.EcuxAcctName = HPStrToVBStr(New String(sQDBIInt.EcuxAcctName))
                        ret.EcuxOverrideDi = HPStrToVBStr(New String(sQDBIInt.EcuxOverrideDi))
                        ret.EcuxOverrideYr = HPStrToVBStr(New String(sQDBIInt.EcuxOverrideYr))
                        ret.EcuxUserActiveFlag = HPStrToVBStr(New String(sQDBIInt.EcuxUserActiveFlag))
                        ret.EcuxCreatePoFlag = HPStrToVBStr(New String(sQDBIInt.EcuxCreatePoFlag))
                        ret.EcuxPostFlag = HPStrToVBStr(New String(sQDBIInt.EcuxPostFlag))
                        ret.EcuxFlag6Rfu = HPStrToVBStr(New String(sQDBIInt.EcuxFlag6Rfu))
                        ret.EcuxFlag7Rfu = HPStrToVBStr(New String(sQDBIInt.EcuxFlag7Rfu))
                        ret.EcuxFlag8Rfu = HPStrToVBStr(New String(sQDBIInt.EcuxFlag8Rfu))
                        ret.EcuxFlag9Rfu = HPStrToVBStr(New String(sQDBIInt.EcuxFlag9Rfu))
                        ret.EcuxFlag10Rfu = HPStrToVBStr(New String(sQDBIInt.EcuxFlag10Rfu))
                        ' The QDBI EcuxDiNo field is 3 characters wide, against 2 in the HP
                        ' layout, and it goes through DeflateString with the arguments 2, "0" and
                        ' True instead of HPStrToVBStr.
                        ret.EcuxDiNo = DeflateString(New String(sQDBIInt.EcuxDiNo), 2, "0", True)
                        ' The QDBI year field is 4 characters wide, against 2 in the HP layout,
                        ' and it goes through QDBIYearToVBStr with "XX".
                        ret.EcuxYrNo = QDBIYearToVBStr(New String(sQDBIInt.EcuxYrNo), "XX")
                        ret.EcuxRfu = HPStrToVBStr(New String(sQDBIInt.EcuxRfu))
                        ret.EcuxAuditId = HPStrToVBStr(New String(sQDBIInt.EcuxAuditId))
                        ' The QDBI audit date and time are 8-character fields read with the
                        ' unsigned-number helpers; the HP branch reads 4-character fields with
                        ' COMPToVBDate and COMPToVar instead.
                        ret.EcuxAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.EcuxAuditDate))
                        ret.EcuxAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.EcuxAuditTime), 0)

                    Case Else
                        ' The HP branch reads the 138-byte layout into the shared field sHPInt and
                        ' then copies every field out of it.
                        sHPInt = sHPInt.FromString(str)
                        ' Every text field here, EcuxDiNo and EcuxYrNo included, passes through
                        ' HPStrToVBStr; only the two audit fields at the end use other converters.
                        ret.EcuxId = HPStrToVBStr(New String(sHPInt.EcuxId))
                        ret.EcuxId2 = HPStrToVBStr(New String(sHPInt.EcuxId2))
                        ret.EcuxUser = HPStrToVBStr(New String(sHPInt.EcuxUser))
                        ret.EcuxUserName = HPStrToVBStr(New String(sHPInt.EcuxUserName))
                        ret.EcuxAcctName = HPStrToVBStr(New String(sHPInt.EcuxAcctName))
                        ret.EcuxOverrideDi = HPStrToVBStr(New String(sHPInt.EcuxOverrideDi))
                        ret.EcuxOverrideYr = HPStrToVBStr(New String(sHPInt.EcuxOverrideYr))
                        ret.EcuxUserActiveFlag = HPStrToVBStr(New String(sHPInt.EcuxUserActiveFlag))
                        ret.EcuxCreatePoFlag = HPStrToVBStr(New String(sHPInt.EcuxCreatePoFlag))
                        ret.EcuxPostFlag = HPStrToVBStr(New String(sHPInt.EcuxPostFlag))
                        ret.EcuxFlag6Rfu = HPStrToVBStr(New String(sHPInt.EcuxFlag6Rfu))
                        ret.EcuxFlag7Rfu = HPStrToVBStr(New String(sHPInt.EcuxFlag7Rfu))
                        ret.EcuxFlag8Rfu = HPStrToVBStr(New String(sHPInt.EcuxFlag8Rfu))
                        ret.EcuxFlag9Rfu = HPStrToVBStr(New String(sHPInt.EcuxFlag9Rfu))
                        ret.EcuxFlag10Rfu = HPStrToVBStr(New String(sHPInt.EcuxFlag10Rfu))
                        ret.EcuxDiNo = HPStrToVBStr(New String(sHPInt.EcuxDiNo))
                        ret.EcuxYrNo = HPStrToVBStr(New String(sHPInt.EcuxYrNo))
                        ret.EcuxRfu = HPStrToVBStr(New String(sHPInt.EcuxRfu))
                        ret.EcuxAuditId = HPStrToVBStr(New String(sHPInt.EcuxAuditId))
                        ret.EcuxAuditDate = COMPToVBDate(New String(sHPInt.EcuxAuditDate))
                        ret.EcuxAuditTime = COMPToVar(New String(sHPInt.EcuxAuditTime), 0)
                End Select
                Return ret
            Catch e As Exception
                ' The message box appears before the rethrow, so the user sees a dialog even when
                ' a caller catches the exception.
                MsgBox("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text inside its own message.
                Throw New ApplicationException("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialization is handed to this structure's AsString with the same format selector, so
        ''' the layout choice matches StringToObject.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new parsed structure, boxed as IMasterfileRetriever; the instance this is
        ''' called on is not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with CharSet Ansi marshals each Char as one byte, so field order and
        ''' SizeConst fix the byte offsets. The sizes sum to 8+8+30+8+8+10×1+2+2+50+4+4+4 = 138
        ''' bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential,
                      CharSet:=CharSet.Ansi)> _
        Private Structure HPStruct
            ''' <summary>
            ''' DictKey field 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxId() As Char

            ''' <summary>
            ''' EcuxId2 exists only in the HP layout and occupies bytes 8 to 15, right after EcuxId
            ''' at bytes 0 to 7.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxId2() As Char

            ''' <summary>
            ''' EcuxUser spans bytes 16 to 45, followed by EcuxUserName at 46 to 53 and EcuxAcctName
            ''' at 54 to 61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EcuxUser() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxUserName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxAcctName() As Char

            ''' <summary>
            ''' The ten one-character flag fields from here down to EcuxFlag10Rfu occupy bytes 62 to
            ''' 71.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxOverrideDi() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxOverrideYr() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxUserActiveFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxCreatePoFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxPostFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag6Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag7Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag8Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag9Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag10Rfu() As Char

            ''' <summary>
            ''' EcuxDiNo is at bytes 72 to 73 and EcuxYrNo at 74 to 75.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcuxDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcuxYrNo() As Char

            ''' <summary>
            ''' EcuxRfu spans bytes 76 to 125.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend EcuxRfu() As Char

            ''' <summary>
            ''' The three 4-byte audit fields sit at bytes 126 to 129, 130 to 133 and 134 to 137,
            ''' closing the 138-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcuxAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcuxAuditDate() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcuxAuditTime() As Char


            ''' <summary>
            ''' Return an HP data struct as a string
            ''' </summary>
            ''' <param name="" >No parameters.</param>
            ''' <returns> An HP Data Structure as a string. </returns>
            ''' <remarks>No Remarks.</remarks>
            Friend Function AsString() As String
                Try
                    Dim arrSize As Integer
                    Dim byteArray() As Byte
                    Dim pointer As IntPtr
                    ' Marshal.SizeOf uses the marshaled layout, 138 bytes here, not the managed
                    ' size of the Char arrays.
                    arrSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    pointer = Marshal.AllocHGlobal(arrSize)
                    Try
                        ' StructureToPtr writes each Char array as SizeConst ANSI bytes at its
                        ' fixed offset in the unmanaged buffer.
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, arrSize)
                    Finally
                        ' The Finally releases the unmanaged buffer even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    ' Each byte becomes one character, so the returned string is as long as the
                    ' marshaled record, 138 characters.
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert a String to an instance of a D_ECOM_USER_XREF.HPStruct.
            ''' </summary>
            ''' <param name="str">String representing a byte array.</param>
            ''' <returns>D_ECOM_USER_XREF.HPStruct structure.</returns>
            ''' <remarks>No Remarks.</remarks>
            Friend Function FromString(ByVal str As String) As D_ECOM_USER_XREF.HPStruct
                Try
                    ' Only the layout of Me matters here; its field values are never read, so
                    ' calling this on the shared instance parses into a fresh value.
                    Dim strSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating zero.
                    ' PtrToStructure then reads SizeOf bytes from that copy, so a shorter str is
                    ' first padded with spaces to the full record of 138 characters.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))
                    ' PtrToStructure copies the first SizeOf bytes into new Char arrays, so the
                    ' unmanaged copy can be released afterwards.
                    Dim s = Marshal.PtrToStructure(strPtr, Me.GetType())
                    ' A Nothing result falls back to an empty HPStruct rather than failing the
                    ' cast.
                    Dim mfStruct As D_ECOM_USER_XREF.HPStruct = If(s Is Nothing, New D_ECOM_USER_XREF.HPStruct(), DirectCast(s, D_ECOM_USER_XREF.HPStruct))
                    Marshal.FreeHGlobal(strPtr)
                    Return mfStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The size is used only when byteArray is Nothing. In that case the String
                    ' argument converts to its first Char, giving 138 spaces.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    End If
                    Dim retString As String = ""
                    For Each value In byteArray
                        ' Chr maps bytes 0 to 127 as ASCII and bytes 128 to 255 through the
                        ' current ANSI code page, matching the ANSI conversion used when reading.
                        retString += Chr(value).ToString
                    Next
                    Return retString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so a 138-character string
                    ' would give 276 bytes, unlike the one byte per character that AsString and
                    ' FromString use.
                    Dim enc As Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct


        ''' <summary>
        ''' With the same Ansi one-byte-per-Char rule, the QDBI layout totals
        ''' 8+30+8+8+10×1+3+4+50+8+8+8 = 145 bytes. It has no EcuxId2, and EcuxDiNo, EcuxYrNo and
        ''' the three audit fields are wider than in HP.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct

            ''' <summary>
            ''' DictKey field 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxId() As Char

            ''' <summary>
            ''' EcuxUser spans bytes 8 to 37, so every later field sits 8 bytes earlier than in the
            ''' HP layout until the wider fields begin.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EcuxUser() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxUserName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxAcctName() As Char

            ''' <summary>
            ''' The ten one-character flag fields occupy bytes 54 to 63.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxOverrideDi() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxOverrideYr() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxUserActiveFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxCreatePoFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxPostFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag6Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag7Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag8Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag9Rfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcuxFlag10Rfu() As Char

            ''' <summary>
            ''' EcuxDiNo spans bytes 64 to 66 and EcuxYrNo 67 to 70.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EcuxDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcuxYrNo() As Char

            ''' <summary>
            ''' EcuxRfu spans bytes 71 to 120.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend EcuxRfu() As Char

            ''' <summary>
            ''' The three 8-byte audit fields sit at bytes 121 to 128, 129 to 136 and 137 to 144.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxAuditDate() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EcuxAuditTime() As Char


            ''' <summary>
            ''' Return a QDBI data struct as a string
            ''' </summary>
            ''' <param name="" >No parameters.</param>
            ''' <returns> A QDBI Data Structure as a string. </returns>
            ''' <remarks>No Remarks.</remarks>
            Friend Function AsString() As String
                Try
                    Dim arrSize As Integer
                    Dim byteArray() As Byte
                    Dim pointer As IntPtr
                    ' Same marshaling path as the HP AsString, but over the 145-byte QDBI layout.
                    arrSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    pointer = Marshal.AllocHGlobal(arrSize)
                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, arrSize)
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    ' Gives a 145-character string, one character per byte.
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert a String to an instance of a D_ECOM_USER_XREF.QDBIStruct.
            ''' </summary>
            ''' <param name="str">String representing a byte array.</param>
            ''' <returns>D_ECOM_USER_XREF.QDBIStruct structure.</returns>
            ''' <remarks>No Remarks.</remarks>
            Friend Function FromString(ByVal str As String) As D_ECOM_USER_XREF.QDBIStruct
                Try
                    Dim strSize As Integer = Marshal.SizeOf(Me)
                    ' As in the HP reader, a shorter str is first padded with spaces to the
                    ' full 145-byte QDBI record.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))
                    ' The first 145 bytes of the padded ANSI copy are read into the QDBI fields in
                    ' declaration order.
                    Dim s = Marshal.PtrToStructure(strPtr, Me.GetType())
                    Dim mfStruct As D_ECOM_USER_XREF.QDBIStruct = If(s Is Nothing, New D_ECOM_USER_XREF.QDBIStruct(), DirectCast(s, D_ECOM_USER_XREF.QDBIStruct))
                    ' The unmanaged copy is released only after PtrToStructure has finished
                    ' copying into managed arrays.
                    Marshal.FreeHGlobal(strPtr)
                    Return mfStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' When byteArray is Nothing, the size of the shared QDBI instance yields a
                    ' string of 145 spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    End If
                    Dim retString As String = ""
                    For Each value In byteArray
                        ' Same byte-to-character mapping as in HPStruct, so the string length
                        ' equals the byte count.
                        retString += Chr(value).ToString
                    Next
                    Return retString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UTF-16 gives two bytes per character, so a 145-character string would give
                    ' 290 bytes.
                    Dim enc As Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct

    End Structure


    Partial Public Structure M_ECOM_ID_MASTER
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are set to fresh objects only by the dummy-argument constructor. A
        ''' default-constructed instance leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public EcidId As String
        Public EcidName As String
        Public EcidNameAbbr As String
        Public EcidUserLength As String
        Public EcidRfu As String
        Public EcidAuditId As String
        Public EcidAuditDate As Date
        Public EcidAuditTime As Integer

        ''' <summary>
        ''' These shared instances are read in GetSize only for their marshaled size, so their field
        ''' values do not matter there.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()


        ''' <summary>
        ''' The argument only selects this constructor, because a Visual Basic Structure cannot
        ''' declare a parameterless Sub New; it is what gives Tag and ExtraData non-Nothing values.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' Return the size for the passed Database structure
        ''' </summary>
        ''' <param name="DataFormatString">Blank String for HPStruct and "QDBI" for QDBIStruct.</param>
        ''' <returns>Returns an integer representing the size of the selected data structure.</returns>
        ''' <remarks>No remarks.</remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            'Make the correct determination based on the data format string
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                'HP Basic
                Try
                    ' Here DataFormatString is trimmed and upper-cased before the match, as in
                    ' FromString, so "qdbi" also reports the QDBI size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The message box and the error text name the QDBI branch, so a report shows
                    ' which layout size failed.
                    MsgBox("Error in GetSizeQDBI.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                'Classic MPE - Windows
                Try
                    ' Any value other than "QDBI" after trimming and upper-casing, including
                    ' Nothing or an empty string, gets the HP record size.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
