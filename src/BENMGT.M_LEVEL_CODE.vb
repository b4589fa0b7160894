' Converts a level-code record between its public fields and one of two fixed-width text layouts,
' chosen by a format name: "QDBI" selects a 75-character layout without the trailing reserved
' block, and any other name selects a 106-character layout. AsString formats each public field
' through QSSHPNET helpers into a private layout structure, which is marshaled to unmanaged memory
' and read back one byte per character. FromString reverses this: it marshals the text into the
' layout structure and converts each slot into a new M_LEVEL_CODE. ObjectToString and
' StringToObject expose the same two paths through IMasterfileRetriever. Both layout structures
' are Shared, so every instance and every call writes into the same scratch values.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports sysUtility = LorroZo.TELTANORNetBase.Utility
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.Interfaces
Imports QCommon = LorroZo.TELTANORNetBase.Common

Partial Public Class BENMGT
#Region "structure structure_name name_separating_character"
    Partial Public Structure M_LEVEL_CODE
        Implements IMasterfileRetriever

#Region "VB Structure with decorated variable names"
        ''' <summary>
        ''' Public fields hold the record in managed form. String fields may be Nothing, and
        ''' AsString then writes blanks of the target slot's width.
        ''' </summary>
        Public BlcDist As String
        Public BlcLevel As String
        Public BlcName As String
        Public BlcNameAbbr As String
        ''' <summary>
        ''' BlcAuditDate and BlcAuditTime are the only non-string fields. AsString encodes them with
        ''' the HP unsigned-number helpers for QDBI and with the COMP helpers otherwise.
        ''' </summary>
        Public BlcAuditDate As Date
        Public BlcAuditTime As Integer
        Public BlcAuditId As String
        Public BlcLevelType As String
        Public BlcAgeLow As String
        Public BlcAgeHigh As String
        ''' <summary>
        ''' BlcRfu exists only in the 106-character layout; the QDBI paths neither write nor read
        ''' it.
        ''' </summary>
        Public BlcRfu As String

        ''' <summary>
        ''' The layout is picked by the trimmed, upper-cased format name, so " qdbi " matches QDBI,
        ''' while any other text, including an empty name, takes the HP layout. Each field is
        ''' written into the shared scratch structure before the whole structure is serialized, so
        ''' the result has the layout's full length regardless of field contents.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Try
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        With sQDBIInt

                            If BlcDist Is Nothing Then
                                ' The district code gets a three-character slot here, against two
                                ' in the HP layout, and passes through InflateString with fill
                                ' character "0". FromString undoes this with DeflateString to two
                                ' characters.
                                .BlcDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            Else
                                .BlcDist = QSSHPNET.InflateString(BlcDist.PadRight(3), 3, "0", False)
                            End If

                            ' The Nothing branch uses the same helper and width; it only
                            ' substitutes blanks so that PadRight is not called on a null
                            ' reference.
                            If BlcLevel Is Nothing Then
                                .BlcLevel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                ' PadRight extends short values to the slot width but does not
                                ' shorten longer ones, so any excess is left to VBStrToHPStr with
                                ' its explicit length.
                                .BlcLevel = QSSHPNET.VBStrToHPStr(BlcLevel.PadRight(4), 4)
                            End If

                            If BlcName Is Nothing Then
                                .BlcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .BlcName = QSSHPNET.VBStrToHPStr(BlcName.PadRight(30), 30)
                            End If

                            If BlcNameAbbr Is Nothing Then
                                .BlcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .BlcNameAbbr = QSSHPNET.VBStrToHPStr(BlcNameAbbr.PadRight(8), 8)
                            End If

                            ' Audit date and time go through the HP unsigned-number helpers. The
                            ' time is passed with 8 and 0, matching the 8-character BlcAuditTime
                            ' slot in QDBIStruct.
                            .BlcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BlcAuditDate)
                            .BlcAuditTime = QSSHPNET.VarToHPUnsignedNum(BlcAuditTime, 8, 0)

                            ' The audit id slot is 8 characters in this layout but 4 in the HP
                            ' layout.
                            If BlcAuditId Is Nothing Then
                                .BlcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .BlcAuditId = QSSHPNET.VBStrToHPStr(BlcAuditId.PadRight(8), 8)
                            End If

                            If BlcLevelType Is Nothing Then
                                .BlcLevelType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcLevelType = QSSHPNET.VBStrToHPStr(BlcLevelType.PadRight(2), 2)
                            End If

                            If BlcAgeLow Is Nothing Then
                                .BlcAgeLow = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcAgeLow = QSSHPNET.VBStrToHPStr(BlcAgeLow.PadRight(2), 2)
                            End If

                            If BlcAgeHigh Is Nothing Then
                                .BlcAgeHigh = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcAgeHigh = QSSHPNET.VBStrToHPStr(BlcAgeHigh.PadRight(2), 2)
                            End If

                            ' Serializes the just-filled shared structure. BlcRfu is not part of
                            ' this layout, so a QDBI string carries no reserved block.
                            Return sQDBIInt.AsString()
                        End With
                    ' Every format name other than QDBI lands here.
                    Case Else
                        With sHPInt
                            If BlcDist Is Nothing Then
                                ' In this layout the district code is a plain two-character
                                ' string, with no InflateString step.
                                .BlcDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcDist = QSSHPNET.VBStrToHPStr(BlcDist.PadRight(2), 2)
                            End If

                            If BlcLevel Is Nothing Then
                                .BlcLevel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .BlcLevel = QSSHPNET.VBStrToHPStr(BlcLevel.PadRight(4), 4)
                            End If

                            If BlcName Is Nothing Then
                                .BlcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .BlcName = QSSHPNET.VBStrToHPStr(BlcName.PadRight(30), 30)
                            End If

                            If BlcNameAbbr Is Nothing Then
                                .BlcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .BlcNameAbbr = QSSHPNET.VBStrToHPStr(BlcNameAbbr.PadRight(8), 8)
                            End If

                            ' In the HP layout the date and time use the COMP helpers and occupy 4
                            ' characters each; the time is passed with 6 and 0.
                            .BlcAuditDate = QSSHPNET.VBDateToCOMP(BlcAuditDate)
                            .BlcAuditTime = QSSHPNET.VarToCOMP(BlcAuditTime, 6, 0)

                            If BlcAuditId Is Nothing Then
                                .BlcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .BlcAuditId = QSSHPNET.VBStrToHPStr(BlcAuditId.PadRight(4), 4)
                            End If

                            If BlcLevelType Is Nothing Then
                                .BlcLevelType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcLevelType = QSSHPNET.VBStrToHPStr(BlcLevelType.PadRight(2), 2)
                            End If

                            If BlcAgeLow Is Nothing Then
                                .BlcAgeLow = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcAgeLow = QSSHPNET.VBStrToHPStr(BlcAgeLow.PadRight(2), 2)
                            End If

                            If BlcAgeHigh Is Nothing Then
                                .BlcAgeHigh = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BlcAgeHigh = QSSHPNET.VBStrToHPStr(BlcAgeHigh.PadRight(2), 2)
                            End If

                            ' The 44-character reserved block is written only on this path.
                            If BlcRfu Is Nothing Then
                                .BlcRfu = QSSHPNET.VBStrToHPStr(Space(44), 44)
                            Else
                                .BlcRfu = QSSHPNET.VBStrToHPStr(BlcRfu.PadRight(44), 44)
                            End If

                            Return sHPInt.AsString()
                        End With
                End Select
            Catch ex As Exception
                ' The error is shown in a modal message box and then rethrown as an
                ' ApplicationException whose text includes the original message and stack trace.
                ' Each Try block in this file follows the same pattern.
                MsgBox("Error in public AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' StringToObject reaches this method. It parses str into the shared layout structure for
        ''' the chosen format, then converts each slot into a fresh M_LEVEL_CODE, leaving the
        ''' receiving instance unchanged.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_LEVEL_CODE
            Try
                ' On the QDBI path BlcRfu is never assigned, so it keeps whatever value this
                ' construction gives it.
                Dim ReturnStruct As New M_LEVEL_CODE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' FromString on the shared value returns a new structure, which replaces
                        ' the shared scratch value. The next AsString or FromString call
                        ' overwrites it again.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' The three-character QDBI district slot is brought back to two
                            ' characters with DeflateString, mirroring the InflateString step in
                            ' AsString.
                            ReturnStruct.BlcDist = QSSHPNET.DeflateString(New String(.BlcDist), 2, "0", True)
                            ReturnStruct.BlcLevel = QSSHPNET.HPStrToVBStr(New String(.BlcLevel))
                            ReturnStruct.BlcName = QSSHPNET.HPStrToVBStr(New String(.BlcName))
                            ReturnStruct.BlcNameAbbr = QSSHPNET.HPStrToVBStr(New String(.BlcNameAbbr))
                            ' Numeric slots are decoded with helpers matching the encoding used in
                            ' AsString: HP unsigned numbers here and COMP on the other path. The 0
                            ' matches the 0 passed when the time was written.
                            ReturnStruct.BlcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.BlcAuditDate))
                            ReturnStruct.BlcAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.BlcAuditTime), 0)
                            ReturnStruct.BlcAuditId = QSSHPNET.HPStrToVBStr(New String(.BlcAuditId))
                            ReturnStruct.BlcLevelType = QSSHPNET.HPStrToVBStr(New String(.BlcLevelType))
                            ReturnStruct.BlcAgeLow = QSSHPNET.HPStrToVBStr(New String(.BlcAgeLow))
                            ReturnStruct.BlcAgeHigh = QSSHPNET.HPStrToVBStr(New String(.BlcAgeHigh))

                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ReturnStruct.BlcDist = QSSHPNET.HPStrToVBStr(New String(.BlcDist))
                            ReturnStruct.BlcLevel = QSSHPNET.HPStrToVBStr(New String(.BlcLevel))
                            ReturnStruct.BlcName = QSSHPNET.HPStrToVBStr(New String(.BlcName))
                            ReturnStruct.BlcNameAbbr = QSSHPNET.HPStrToVBStr(New String(.BlcNameAbbr))
                            ' COMP decoding here pairs with VBDateToCOMP and VarToCOMP in the HP
                            ' branch of AsString.
                            ReturnStruct.BlcAuditDate = QSSHPNET.COMPToVBDate(New String(.BlcAuditDate))
                            ReturnStruct.BlcAuditTime = QSSHPNET.COMPToVar(New String(.BlcAuditTime), 0)
                            ReturnStruct.BlcAuditId = QSSHPNET.HPStrToVBStr(New String(.BlcAuditId))
                            ReturnStruct.BlcLevelType = QSSHPNET.HPStrToVBStr(New String(.BlcLevelType))
                            ReturnStruct.BlcAgeLow = QSSHPNET.HPStrToVBStr(New String(.BlcAgeLow))
                            ReturnStruct.BlcAgeHigh = QSSHPNET.HPStrToVBStr(New String(.BlcAgeHigh))
                            ReturnStruct.BlcRfu = QSSHPNET.HPStrToVBStr(New String(.BlcRfu))
                        End With
                End Select
                Return ReturnStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The text comes from the instance the method is called on,
        ''' so callers must invoke it on the record they want serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned M_LEVEL_CODE is boxed into the interface type, and the instance this is
        ''' called on is not modified.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

#Region "HPStruct  "
        ''' <summary>
        ''' Field order and each SizeConst define the HP record: 2+4+30+8+4+4+4+2+2+2+44 = 106
        ''' characters. Marshal.SizeOf reports that width because each Char marshals as one byte
        ''' under the default ANSI character set.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend BlcLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend BlcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend BlcNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend BlcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend BlcAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend BlcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcLevelType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcAgeLow() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcAgeHigh() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=44)>
            Friend BlcRfu() As Char

            ''' <summary>
            ''' Produces the raw record text. It marshals the structure into a temporary unmanaged
            ''' buffer of the layout size, copies those bytes back, and maps each byte to one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim rtrn As String
                    Dim stractualsize As Integer = Marshal.SizeOf(Me)
                    ' Declared with upper bound SizeOf - 1, so the array holds exactly SizeOf
                    ' bytes, the count that Marshal.Copy reads.
                    Dim bytestruct(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As IntPtr = Marshal.AllocHGlobal(stractualsize) ' allocate some unmanaged memory ... 
                    Try
                        Marshal.StructureToPtr(Me, myIntPtr, True) ' move data from managed to unmanaged memory ...
                        Marshal.Copy(myIntPtr, bytestruct, 0, stractualsize) ' move data from unmanaged back to managed memory ...
                    Finally
                        ' Freeing happens in Finally so the buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(myIntPtr) ' deallocate the unmanaged memory .. 
                    End Try


                    rtrn = ByteArrayToString(bytestruct)
                    Return rtrn
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from the first 106 characters of str. Characters beyond that
            ''' are ignored, because PtrToStructure reads only the layout size from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim stractualsize As Integer = Marshal.SizeOf(Me)
                    ' Shorter input is first padded with spaces to the layout size (106 or 75
                    ' characters), since PtrToStructure reads the full layout size from this
                    ' buffer; each character becomes one ANSI byte.
                    Dim myIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stractualsize)))
                    ' Example: "0112" is padded with 102 spaces, so BlcDist receives "01",
                    ' BlcLevel receives "12" plus two spaces, and every later slot is blank.
                    Dim returnstruct As HPStruct = CType(Marshal.PtrToStructure(myIntPtr, Me.GetType()), HPStruct)
                    ' Freed only after PtrToStructure has copied the bytes into the managed
                    ' structure, which does not refer to this buffer.
                    Marshal.FreeHGlobal(myIntPtr)
                    Return returnstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps each byte through the current ANSI code page, mirroring StringToHGlobalAnsi
            ''' in FromString, so text keeps its one-byte-per-character form both ways. A Nothing
            ''' array yields 106 spaces, the HP layout width read from the shared sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim stractualsize As Integer = Marshal.SizeOf(sHPInt)
                    Dim ReturnString As String
                    If byteArray Is Nothing Then
                        ReturnString = New String(CChar(Space(1)), stractualsize)
                        Return ReturnString
                    Else
                        Dim sb As New StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ReturnString = sb.ToString
                    End If

                    Return ReturnString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 with two bytes per character, unlike the
            ''' one-byte-per-character conversion that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim uniEncoding As New UnicodeEncoding()
                    Return uniEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

#Region "QDBIStruct"
        <StructLayout(LayoutKind.Sequential)>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout: 3+4+30+8+8+8+8+2+2+2 = 75 characters. Compared with HPStruct, the
            ''' district, audit date, audit time and audit id slots are wider, and the 44-character
            ''' reserved block is absent.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend BlcDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend BlcLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend BlcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend BlcNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend BlcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend BlcAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend BlcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcLevelType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcAgeLow() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend BlcAgeHigh() As Char

            ''' <summary>
            ''' Uses the same serialization steps as HPStruct.AsString, sized by this layout, so the
            ''' result is 75 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim rtrn As String
                    Dim stractualsize As Integer = Marshal.SizeOf(Me)
                    Dim bytestruct(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As IntPtr = Marshal.AllocHGlobal(stractualsize) ' allocate some unmanaged memory ... 
                    Try
                        Marshal.StructureToPtr(Me, myIntPtr, True) ' move data from managed to unmanaged memory ...
                        Marshal.Copy(myIntPtr, bytestruct, 0, stractualsize) ' move data from unmanaged back to managed memory ...
                    Finally
                        Marshal.FreeHGlobal(myIntPtr) ' deallocate the unmanaged memory .. 
                    End Try


                    rtrn = ByteArrayToString(bytestruct)
                    Return rtrn
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Short input is padded to 75 characters, and longer input contributes only its first
            ''' 75.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim stractualsize As Integer = Marshal.SizeOf(Me)
                    Dim myIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stractualsize)))
                    ' Example: "0010112" fills BlcDist with "001" and BlcLevel with "0112", and
                    ' the remaining slots are spaces.
                    Dim returnstruct As QDBIStruct = CType(Marshal.PtrToStructure(myIntPtr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(myIntPtr)
                    Return returnstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
        ''' <summary>
        ''' Shared scratch structures: every AsString and FromString call on any M_LEVEL_CODE
        ''' instance overwrites them. Each call therefore sets every field it later reads before
        ''' using it.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
    End Structure
#End Region
End Class
