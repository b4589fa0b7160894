' Converts records between a structure of public fields and a fixed-width text record in one of
' two layouts, QDBI or HP, chosen by a format name. On the way out, AsString puts each field
' through a QSSHPNET converter into a Shared layout structure, marshals that structure to ANSI
' bytes and turns each byte into one character. FromString runs the same path backwards and
' returns a new structure. Each structure's Shared layout instances are scratch storage that every
' call overwrites. Every failure shows a message box and then throws an ApplicationException
' carrying the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class RETSYS

    Partial public Structure D_WRH_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Turns each byte into one character with Chr, which maps bytes above 127 through the
            ''' system ANSI code page, so the string has exactly one character per byte. A Nothing
            ''' array instead gives a run of spaces as long as the marshaled size of the Shared
            ''' sQDBIInt. Space(1) is a one-character String that New String accepts as a Char only
            ''' because Option Strict is Off.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Microsoft.VisualBasic.Space(1), iSize)
                    Else
                        Dim strText As String = ""
                        For Each byteItem As Byte In byteArray
                            strText = strText & Chr(byteItem).ToString()
                        Next
                        Return strText
                    End If
                Catch ex As Exception
                    ' The message box waits for the user before the rethrow. The new
                    ' ApplicationException holds the original message and stack trace only as
                    ' text, not as an inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Encoding.Unicode gives UTF-16 little-endian bytes, two per character, so "AB"
            ''' becomes 4 bytes. This differs from the one byte per character that ByteArrayToString
            ''' reads. A Nothing str makes GetBytes throw, which ends in the message box and
            ''' ApplicationException below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

    ''' <summary>
    ''' Holds one record as plain fields and converts it to and from the two fixed-width layouts
    ''' through its nested HPStruct and QDBIStruct. Tag and ExtraData are created only by the
    ''' constructor that takes an argument. A default value, or one made with New M_PERS_SC_CAT(),
    ''' has both set to Nothing.
    ''' </summary>
    public Structure M_PERS_SC_CAT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PsccCategory As String
        Public PsccDesc As String
        Public PsccAbbr As String
        Public PsccAuditId As String
        ''' <summary>
        ''' Written through VBDateToHPUnsignedNum into an 8-character slot for QDBI, or through
        ''' VBDateToCOMP into a 4-character slot for HP. It is read back with the matching reader in
        ''' FromString.
        ''' </summary>
        Public PsccAuditDate As Date
        ''' <summary>
        ''' Written with VarToHPUnsignedNum or VarToCOMP, both given the arguments 8 and 0. On
        ''' reading, the decoded value is forced back to Integer with CInt.
        ''' </summary>
        Public PsccAuditTime As Integer
        ''' <summary>
        ''' Every AsString and FromString call, from any instance, writes into these two Shared
        ''' layouts. After a call they hold the last record encoded or decoded in that format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. It exists because a structure cannot declare its own
        ''' parameterless constructor, and this is the only shown way to get Tag and ExtraData
        ''' created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is trimmed and uppercased here first, as in AsString and FromString.
        ''' So "qdbi" returns the QDBI size of 104 here and selects the 104-byte QDBI layout
        ''' there. Any other text, including Nothing, means HP.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the Shared instance gives the marshaled byte size. This equals the
                    ' length of the string that AsString returns in the same format.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP layout is 92 bytes: 4 + 60 + 16 + 4 + 4 + 4.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Uses the same normalization as GetSize and FromString, so a format string like "
            ' qdbi " still takes the QDBI branch.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field is padded on the right to its slot width before
                        ' conversion, and a Nothing field becomes all spaces. VBStrToHPStr
                        ' therefore always gets text at least as long as the width it is told.
                        ' PadRight does not shorten text that is already longer.
                        If PsccCategory IsNot Nothing Then
                            .PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccCategory.PadRight(4), 4)
                        Else
                            .PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PsccDesc IsNot Nothing Then
                            ' In QDBI the category fills offsets 0 to 3, the description 4 to 63
                            ' and the abbreviation 64 to 79.
                            .PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccDesc.PadRight(60), 60)
                        Else
                            .PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If PsccAbbr IsNot Nothing Then
                            .PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccAbbr.PadRight(16), 16)
                        Else
                            .PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If PsccAuditId IsNot Nothing Then
                            ' The QDBI audit id slot is 8 characters, twice the HP one. Together
                            ' with the wider date and time slots, this makes QDBI 12 bytes longer
                            ' than HP: 104 against 92.
                            .PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccAuditId.PadRight(8), 8)
                        Else
                            .PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date fills offsets 88 to 95 and the time 96 to 103, the last bytes
                        ' of the 104-byte record.
                        .PsccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PsccAuditDate)
                        .PsccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PsccAuditTime, 8, 0)
                    End With
                    ' Marshals the freshly filled Shared layout, so the returned string reflects
                    ' only this call's fields.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP branch encodes the same three leading text fields at the same offsets
                    ' as QDBI. Only the last three slots shrink to 4 characters.
                    With sHPInt
                        If PsccCategory IsNot Nothing Then
                            .PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccCategory.PadRight(4), 4)
                        Else
                            .PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PsccDesc IsNot Nothing Then
                            .PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccDesc.PadRight(60), 60)
                        Else
                            .PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If PsccAbbr IsNot Nothing Then
                            .PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccAbbr.PadRight(16), 16)
                        Else
                            .PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If PsccAuditId IsNot Nothing Then
                            ' The audit id is padded to 4 here, so it sits at offsets 80 to 83 of
                            ' the 92-byte record.
                            .PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PsccAuditId.PadRight(4), 4)
                        Else
                            .PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' COMP conversions fill 4-character slots: the date at 84 to 87 and the
                        ' time at 88 to 91. The QDBI branch uses 8-character unsigned-number slots
                        ' for the same values.
                        .PsccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(PsccAuditDate)
                        .PsccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(PsccAuditTime, 8, 0)
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Reads only its arguments, not the instance it is called on. Decoded values go into a new
        ''' structure, so the caller must use the return value; the calling instance stays
        ''' unchanged.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PERS_SC_CAT
            Try
                ' Built through the argument constructor, so the returned record has a Tag and an
                ' empty ExtraData. IsDirty stays False.
                Dim newObj As New M_PERS_SC_CAT(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The parsed layout is stored into the Shared field before its arrays are
                    ' read. That shared field now holds this record until the next call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Each char array becomes a String and goes through the QSSHPNET reader that
                    ' mirrors the converter AsString used for the same slot in this layout.
                    newObj.PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PsccCategory))
                    newObj.PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PsccDesc))
                    newObj.PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PsccAbbr))
                    newObj.PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PsccAuditId))
                    newObj.PsccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PsccAuditDate))
                    ' CInt forces the decoded number to Integer. A value outside the Integer range
                    ' makes CInt throw, and that ends in the ApplicationException below.
                    newObj.PsccAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PsccAuditTime), 0))
                Else
                    ' Mirrors the QDBI branch but reads the 92-byte layout and uses the COMP
                    ' readers for date and time.
                    sHPInt = sHPInt.FromString(str)
                    newObj.PsccCategory = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PsccCategory))
                    newObj.PsccDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PsccDesc))
                    newObj.PsccAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PsccAbbr))
                    newObj.PsccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PsccAuditId))
                    newObj.PsccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PsccAuditDate))
                    newObj.PsccAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PsccAuditTime), 0))
                End If
                Return newObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Encodes the structure the call is made on. The obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned structure is boxed as IMasterfileRetriever, so changes made through that
        ''' interface reference touch only the boxed copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Six char arrays of 4, 60, 16, 4, 4 and 4 characters, laid out in declaration order.
        ''' Under the default ANSI marshaling of a structure, each character takes one byte, so
        ''' field order is byte order.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PsccCategory() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> Friend PsccDesc() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> Friend PsccAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PsccAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PsccAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PsccAuditTime() As Char
            Friend Function AsString() As String
                Try
                    ' The array length and iSize both come from SizeOf(Me), 92 here, so Copy fills
                    ' the array exactly.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is released in Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes each char array as ANSI bytes at its declared
                        ' offset in the buffer.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte, so the returned string is 92 characters long.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Me supplies only the size and the type to build. The parsed values come back as a
            ''' new HPStruct, and Me's own arrays are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text into unmanaged memory in the system ANSI
                    ' code page. This is the same code page Chr used when AsString built the
                    ' string, so characters within it come back as the bytes they were written
                    ' from.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads SizeOf(Me) bytes from the start of the ANSI copy of
                    ' str. So a shorter str was first padded with spaces to the full layout length,
                    ' 92 or 104 characters, and anything past that is ignored.
                    Dim newObj As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The buffer must be freed only after PtrToStructure has copied the bytes into
                    ' newObj.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return newObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Works the same way as the QDBI copy, but its fallback for a Nothing array is sized
            ''' from sHPInt, giving 92 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Microsoft.VisualBasic.Space(1), iSize)
                    Else
                        Dim strText As String = ""
                        For Each byteItem As Byte In byteArray
                            strText = strText & Chr(byteItem).ToString()
                        Next
                        Return strText
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Gives two bytes per character, unlike the one byte per character that
                    ' AsString produces.
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Arrays of 4, 60, 16, 8, 8 and 8 characters make a 104-byte layout. Only the last three
        ''' widths differ from HPStruct.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PsccCategory() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> Friend PsccDesc() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> Friend PsccAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PsccAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PsccAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PsccAuditTime() As Char
            Friend Function AsString() As String
                Try
                    ' Same steps as HPStruct.AsString. SizeOf(Me) is 104 here, and the buffer is
                    ' freed in Finally.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The returned string has 104 characters, one per marshaled byte.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged. M_PERS_SC_CAT.FromString assigns
            ''' the result to its Shared field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim newObj As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' Freed only after PtrToStructure has copied the 104 bytes into newObj.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return newObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The fallback for a Nothing array is sized from sQDBIInt, giving 104 spaces.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Microsoft.VisualBasic.Space(1), iSize)
                    Else
                        Dim strText As String = ""
                        For Each byteItem As Byte In byteArray
                            strText = strText & Chr(byteItem).ToString()
                        Next
                        Return strText
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Gives two UTF-16 bytes per character, unlike the one byte per character used
                    ' by AsString.
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_PERS_SC_TYPE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' As in M_PERS_SC_CAT, Tag and ExtraData stay Nothing unless the argument constructor
        ''' runs.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PsctType As String
        Public PsctDesc As String
        Public PsctAbbr As String
        Public PsctCategory As String
        Public PsctTypeActual As String
        Public PsctUseFlag As String
        Public PsctMiscFlag02 As String
        Public PsctMiscFlag03 As String
        Public PsctMiscFlag04 As String
        Public PsctMiscFlag05 As String
        Public PsctMiscFlag06 As String
        Public PsctMiscFlag07 As String
        Public PsctMiscFlag08 As String
        Public PsctMiscFlag09 As String
        Public PsctMiscFlag10 As String
        Public PsctAuditId As String
        Public PsctAuditDate As Date
        Public PsctAuditTime As Integer
        ''' <summary>
        ''' These are the Shared scratch layouts of this structure. They cannot be the ones
        ''' M_PERS_SC_CAT uses, since those nested types are Private to it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. Like the M_PERS_SC_CAT constructor, it exists only to create
        ''' Tag and an empty ExtraData, which a structure's default value leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure

End Class
