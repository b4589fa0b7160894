Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Text


Partial Public Class PERPAY


#Region "M_PPC -  PERSONNEL/PAY CODE"

#Region "SENMPS - "


#Region "M_SEN_CLASS STRUCTURE"


    ''' <summary>
    ''' A managed PERPAY related class.
    ''' </summary>
    Partial Public Structure M_SEN_CLASS
        Implements IMasterfileRetriever

#Region "CHILD CLASS HP AREA"

        ''' <summary>
        ''' Precise memory overlay, used internally
        ''' </summary>
        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Private Structure HPStruct

            ''' <summary>
            ''' With Pack 1 and Ansi characters, each Char is one byte with no padding, so this
            ''' record is 2+2+30+8+4+4+4 = 54 bytes. Reordering fields or changing a SizeConst moves
            ''' the offset of every field after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()


            ''' <summary>
            ''' Outputs this structure as a string.
            ''' </summary>
            ''' <returns>String AS STRING</returns>
            Friend Function AsString() As String
                Try


                    ' For this layout the size is 54. The array's upper bound is size minus 1, so
                    ' it holds exactly one record.
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
                    Dim strByte(System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
                    Dim mem As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structSize)

                    ' Load structure in memory pointed to by mem.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Of HPStruct)(Me, mem, True)
                        ' Copy data from memory into an HRP string
                        System.Runtime.InteropServices.Marshal.Copy(mem, strByte, 0, structSize)
                        ' Release memory previously allocated with AllocHGlobal.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(mem)
                    End Try

                    ' Convert HP Byte array to .NET string and return it.
                    Return ByteArrayToString(strByte)


                Catch ex As Exception

                    ' The message box blocks until it is dismissed. Then a new
                    ' ApplicationException carries the message and stack trace as text, and the
                    ' original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Receives a string as input and forces that data into this structure.  Then returns this structure.
            ''' </summary>
            ''' <param name="str">String in Least Significant Bit (LSB) order as returned from HP.</param>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try


                    Dim structSize = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page and adds one
                    ' terminating zero byte. PtrToStructure then reads the full record length from
                    ' that buffer, so a shorter str is first padded with spaces to 54 single-byte
                    ' characters for this layout.
                    Dim mem As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    Dim NewData As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mem, Me.GetType), HPStruct)

                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' unmanaged buffer can be released before the result is returned.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(mem)
                    Return NewData


                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try


            End Function
            ''' <summary>
            ''' gets string from a byte array
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try


                    ' Only the layout of the shared value matters here. SizeOf returns the same
                    ' size whatever its fields hold.
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Dim myString As String


                    ' A missing array yields a blank record of the full layout length, 54 spaces
                    ' here, rather than an empty string.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), structSize)


                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps each byte to exactly one character, so the string length equals
                        ' the record length. Bytes above 127 are mapped through the current ANSI
                        ' code page.
                        sb.Append(Chr(CInt(b)))
                    Next
                    myString = sb.ToString

                    Return myString
                Catch ex As Exception


                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)



                End Try


            End Function
            ''' <summary>
            ''' Returns a byte array (from a string) as needed by HP
            ''' </summary>
            ''' <param name="str">as string</param>
            ''' <returns>byte array for HP</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try


                    ' UTF-16 little-endian gives two bytes per character, so "AB" becomes 4 bytes.
                    ' This is not the reverse of ByteArrayToString, which makes one character per
                    ' byte.
                    Dim enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)


                Catch ex As Exception


                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try


            End Function
        End Structure ' Private HPStruct


#End Region 'PRIVATE CHILD CLASS


#Region "CHILD CLASS QDBI AREA"

        ''' <summary>
        ''' Precise Memory overlay, used internally.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Private Structure QDBIStruct


            ''' <summary>
            ''' The same packing gives 3+2+30+8+8+8+8 = 67 bytes. Dist is one byte wider here than
            ''' in the MPE record, and the audit fields are twice as wide.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend Dist As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()


            ''' <summary>
            ''' Outputs this structure as a string.
            ''' </summary>
            ''' <returns>String  PIC AS STRING</returns>
            Friend Function AsString() As String
                Try


                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' For this layout the size is 67, so the array holds exactly one 67-byte
                    ' record.
                    Dim strByte(System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim mem As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structSize)

                    ' Load structure in memory pointed to by mem.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Of QDBIStruct)(Me, mem, True)
                        ' Copy data from memory into an HRP string
                        System.Runtime.InteropServices.Marshal.Copy(mem, strByte, 0, structSize)
                        ' Release memory previously allocated with AllocHGlobal.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(mem)
                    End Try

                    ' Convert HP Byte array to .NET string and return it.
                    Return ByteArrayToString(strByte)


                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Receives a string as input and forces that data into this structure.  Then returns this structure.
            ''' </summary>
            ''' <param name="str">String in Least Significant Bit (LSB) order as returned from HP.</param>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try


                    Dim structSize = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The same rule applies as for the MPE layout, but this record is 67 bytes, so
                    ' a shorter str is padded with spaces to 67 single-byte characters.
                    Dim mem As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    Dim NewData As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mem, Me.GetType), QDBIStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(mem)
                    Return NewData


                Catch ex As Exception


                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try
            End Function
            ''' <summary>
            ''' gets string from a byte array
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try


                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Dim myString As String

                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), structSize)


                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr(b) widens the Byte to Integer, so this gives one character per byte,
                        ' as in the MPE conversion.
                        sb.Append(Chr(b))
                    Next
                    myString = sb.ToString

                    Return myString


                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function
            ''' <summary>
            ''' Returns a byte array (from a string) as needed by HP
            ''' </summary>
            ''' <param name="str">as string</param>
            ''' <returns>byte array for HP</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try


                    Dim enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)


                Catch ex As Exception


                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try

            End Function
        End Structure 'Private QDBIStruct

#End Region 'PRIVATE CHILD CLASS

#Region "MODULE-LEVEL VARIABLES"

        'Private to hide from the outside world and efficiently recycle 
        'internal structures - was global Type definition - 05/02/2006

#End Region 'private MODULE-LEVEL VARIABLES

#Region "MODULE-LEVEL METHODS"
        ''' <summary>
        ''' Outputs this structure as a string.
        ''' </summary>
        ''' <param name="DataFormatString">"QDBI", Any other value ASSUMED to be MPE.</param>
        ''' <returns>String</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Format matching ignores case and surrounding blanks. Any value other than QDBI, an
            ' empty string included, uses the MPE layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                '-- Q
                Try
                    With sQDBIInt
                        If Me.Dist Is Nothing Then
                            ' A missing Dist becomes three blanks passed to InflateString with
                            ' "0", the same call made for a present value padded to 3.
                            .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False), Char())
                        End If
                        If Me.Code Is Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2), Char())
                        End If
                        If Me.Name Is Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                        End If
                        If Me.AuditId Is Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                        End If

                        ' QDBI writes the audit date and time into 8-byte fields through the
                        ' unsigned number helpers. The MPE branch uses the COMP helpers and 4-byte
                        ' fields.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CObj(Me.AuditTime), 8, 0), Char())
                        Return sQDBIInt.AsString
                    End With


                Catch ex As Exception


                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try
            Else
                '-- Assume it's MPE
                Try
                    With sHPInt
                        If Me.Dist Is Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2), Char())
                        End If
                        If Me.Code Is Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2), Char())
                        End If
                        If Me.Name Is Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                        End If
                        If Me.AuditId Is Nothing Then
                            ' AuditId is padded to 4 here but to 8 in the QDBI branch, matching
                            ' the different field widths of the two layouts.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                        End If

                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(Me.AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(CObj(Me.AuditTime), 8, 0), Char())
                        Return sHPInt.AsString
                    End With


                Catch ex As Exception


                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
        End Function
        ''' <summary>
        ''' Receives a string as input and forces that data into this structure.  Then returns this structure.
        ''' </summary>
        ''' <param name="str">String in Big-Endian (most significant byte first) order as returned from HP.</param>
        ''' <param name="DataFormatString">"QDBI", Any other value ASSUMED to be MPE.</param>
        ''' <returns>This Structure</returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_SEN_CLASS

            Try


                ' Results go into a new value and this instance is never changed, so callers must
                ' use the returned structure.
                Dim ReturnStruct = New M_SEN_CLASS("")


                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    '-- Deal exclusively with HP Return
                    sQDBIInt = sQDBIInt.FromString(str)


                    ' Dist is read back through DeflateString to width 2, while the MPE branch
                    ' reads its 2-byte field as it stands.
                    ReturnStruct.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    ReturnStruct.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    ReturnStruct.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    ReturnStruct.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    ReturnStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ReturnStruct.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt converts the helper's result. A value outside Integer range raises
                    ' OverflowException, which reaches the catch below.
                    ReturnStruct.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    '-- Assume it's MPE
                    '-- Deal exclusively with HP Return
                    sHPInt = sHPInt.FromString(str)


                    ReturnStruct.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    ReturnStruct.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    ReturnStruct.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    ReturnStruct.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    ReturnStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ReturnStruct.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    ReturnStruct.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))

                End If
                Return ReturnStruct

            Catch ex As Exception

                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


            End Try
        End Function
        ''' <summary>
        ''' Outputs the given structure as a string.
        ''' </summary>
        ''' <param name="obj">Structure to output.</param>
        ''' <param name="DataFormatString">"QDBI", Any other value ASSUMED to be MPE.</param>
        ''' <returns>String</returns>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not read. The record produced always comes from this instance.
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Builds a structure from a string as returned from HP.
        ''' </summary>
        ''' <param name="str">String as returned from HP.</param>
        ''' <param name="DataFormatString">"QDBI", Any other value ASSUMED to be MPE.</param>
        ''' <returns>The new structure</returns>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The result is the new structure boxed as the interface, and this instance stays as
            ' it was.
            Return FromString(str, DataFormatString)
        End Function


#End Region 'private MODULE-LEVEL METHODS

    End Structure 'M_SEN_CLASS

#End Region

#End Region 'SENMPS

#End Region 'M_PPC -  PERSONNEL/PAY CODE

#Region "M_SKILL_CODE - SKILL CODE"

#Region "SKLMPS - Skill/Skill Rating"
    ''' <summary>
    ''' A managed PERPAY related class.
    ''' </summary>
    Partial Public Structure M_SKILL_CODE
        Implements IMasterfileRetriever

#Region "MODULE-LEVEL VARIABLES"

        ''' <summary>
        ''' Both stay Nothing on an instance made without the string constructor, so code that reads
        ''' ExtraData needs that constructor or a null check.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)


        Public IsDirty As Boolean
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer


        'Private to hide from the outside world and efficiently recycle 
        'internal structures - was global Type definition - 05/02/2006
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct




#End Region 'private MODULE-LEVEL VARIABLES

        ''' <summary>
        ''' Codes constructor to accept parameters to prevent the No-parameter default constructor from firing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Assigning a fresh value resets every field, including IsDirty and the audit fields,
            ' before Tag and ExtraData are created. The dummy argument is never read.
            Me.New()
            Me.Tag = New Object

            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)

        End Sub

#Region "MODULE-LEVEL METHODS"
        ''' <summary>
        ''' defines size at runtime for this structure depending upon whether it is MPE or Q
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the name is trimmed and upper-cased before this
            ' test, so "qdbi" or " QDBI" returns the QDBI size here too.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                'Q
                Try
                    ' SizeOf gives the byte length of the packed layout, whatever the shared
                    ' value's fields contain.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'MPE
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region 'private MODULE-LEVEL METHODS

    End Structure ' M_SKILL_CODE

#End Region 'SKLMPS -  Skill/Skill Rating

#End Region 'M_SKILL_CODE - SKL CODE

End Class 'PERPAY
