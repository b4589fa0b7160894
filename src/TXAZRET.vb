' Holds one TXAZRET record as .NET fields and converts it to and from a fixed-width string in one
' of two layouts, chosen by a format name: "QDBI" selects QDBIStruct (84 characters), and any
' other value selects HPStruct (62 characters). Writing passes each public field through a
' QSSHPNET converter into the matching shared layout instance, then marshals that instance to
' bytes, one character per byte. Reading pads the input, marshals it into a layout value that is
' stored back into the same shared instance, and converts each field into a new TXAZRET. Both
' shared layout instances are reused by every call on every TXAZRET, so each call overwrites what
' the previous one left.
Imports LorroZo.TELTANORNetBase
Imports System.Collections.Generic
Imports System.Runtime.InteropServices


Partial Public Class PERPAY

    Partial Public Structure TXAZRET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Only the String constructor creates Tag and ExtraData, so a TXAZRET made with New
        ''' TXAZRET() leaves both Nothing. Tag, ExtraData and IsDirty are never written to or read
        ''' from either string layout.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' This is the compact layout, used for every format name except "QDBI". Each Char marshals
        ''' as one byte here, so the fields add up to 4+4+4+30+5*4 = 62 bytes in declaration order.
        ''' Changing a SizeConst or the field order moves every later field in the string.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretEffDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretAuditDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretAuditId() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend TxazretComment() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretCeRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretCrRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretLtdERate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretLtdRRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend TxazretACRRate() As Char

            ''' <summary>
            ''' Marshals this value into an unmanaged block, copies that block into a byte array of
            ''' SizeOf(Me) bytes, and maps each byte to one character, giving exactly 62 characters.
            ''' Each Char array field must already hold exactly its SizeConst length for
            ''' StructureToPtr to marshal it.
            ''' </summary>
            Friend Function AsString() As String

                'Convert a structure to byte array then to string. 
                'This requires NO c/c++ dll calls.
                'Allowed data types to be used in structures: Byte, integer, long, short, single, double. ANY others must be converted.

                Try
                    Dim leng As Integer
                    Dim exArr() As Byte
                    Dim structPtr As IntPtr

                    leng = Marshal.SizeOf(Me)
                    ReDim exArr(Marshal.SizeOf(Me) - 1)
                    structPtr = Marshal.AllocHGlobal(leng)
                    Try
                        Marshal.StructureToPtr(Me, structPtr, True)
                        Marshal.Copy(structPtr, exArr, 0, leng)
                    Finally
                        Marshal.FreeHGlobal(structPtr)
                    End Try

                    AsString = ByteArrayToString(exArr)

                Catch ex As Exception
                    ' Every catch in this file shows a message box first and then throws an
                    ' ApplicationException. The original exception reaches the caller only as text
                    ' inside that message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Uses the same one-character-per-byte mapping as the STT_D_SUBSTITUTE copy. For a
            ''' Nothing array it returns 62 spaces, the marshalled size of the shared sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim leng As Integer = Marshal.SizeOf(sHPInt)


                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), leng)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim uEncoder As New System.Text.UnicodeEncoding()
                    Return uEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Me supplies only the size and the type, so calling this on the shared sHPInt leaves
            ''' sHPInt unchanged until the caller assigns the result. Example: "ABCD" is padded to
            ''' 62 characters, its four bytes fill TxazretEffDate, and every other field reads as
            ''' spaces. A string longer than 62 is not cut, and only its first 62 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim structPtr As IntPtr
                    Dim thestruct As HPStruct
                    Dim leng As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to SizeOf(Me) characters, because
                    ' PtrToStructure reads that many bytes from the ANSI copy. Characters outside
                    ' the system code page are replaced during that conversion.
                    structPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(leng)))
                    ' PtrToStructure returns a boxed copy, which CType unboxes into thestruct.
                    thestruct = CType(Marshal.PtrToStructure(structPtr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(structPtr)
                    Return thestruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' This is the long layout: three fields of 8, one of 30 and five of 6 add up to 84
            ''' bytes, the size GetSize returns for "QDBI". The 8-character AuditId and 30-character
            ''' Comment widths match the padding the public AsString applies in its QDBI branch.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend TxazretEffDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend TxazretAuditDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend TxazretAuditId() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend TxazretComment() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend TxazretCeRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend TxazretCrRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend TxazretLtdERate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend TxazretLtdRRate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend TxazretACRRate() As Char

            ''' <summary>
            ''' Follows the same marshal, copy and map sequence as HPStruct.AsString, but the result
            ''' is 84 characters.
            ''' </summary>
            Friend Function AsString() As String

                'Convert a structure to byte array then to string. 
                'This requires NO c/c++ dll calls.
                'Allowed data types to be used in structures: Byte, integer, long, short, single, double. ANY others must be converted.

                Try
                    Dim leng As Integer
                    Dim exArr() As Byte
                    Dim structPtr As IntPtr

                    leng = Marshal.SizeOf(Me)
                    ReDim exArr(Marshal.SizeOf(Me) - 1)
                    structPtr = Marshal.AllocHGlobal(leng)
                    Try
                        Marshal.StructureToPtr(Me, structPtr, True)
                        Marshal.Copy(structPtr, exArr, 0, leng)
                    Finally
                        Marshal.FreeHGlobal(structPtr)
                    End Try

                    AsString = ByteArrayToString(exArr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Works as HPStruct.FromString does, but pads to 84. For example, a 62-character
            ''' compact string passed here under "QDBI" gets 22 trailing spaces and is read at the
            ''' long offsets. The format name must therefore match the one used when the string was
            ''' written.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim structPtr As IntPtr
                    Dim thestruct As QDBIStruct
                    Dim leng As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to SizeOf(Me) characters, 84 for
                    ' this layout, because PtrToStructure reads that many bytes from the ANSI copy.
                    structPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(leng)))
                    thestruct = CType(Marshal.PtrToStructure(structPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(structPtr)
                    Return thestruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        'Dim Fields 
        Public TxazretEffDate As Date
        ''' <summary>
        ''' AsString converts the dates and strings into the layout's character fields, writing a
        ''' Nothing AuditId or Comment as spaces. FromString fills every one of these fields from
        ''' the string.
        ''' </summary>
        Public TxazretAuditDate As Date
        Public TxazretAuditId As String
        Public TxazretComment As String
        ''' <summary>
        ''' The rates are Object, so they hold whatever VarToHPUnsignedNum or VarToCOMP accept on
        ''' writing. On reading they hold whatever HPUnsignedNumToVar or COMPToVar return.
        ''' </summary>
        Public TxazretCeRate As Object
        Public TxazretCrRate As Object
        Public TxazretLtdERate As Object
        Public TxazretLtdRRate As Object
        Public TxazretACRRate As Object

        ''' <summary>
        ''' These scratch layouts are shared by all TXAZRET values: AsString fills one in place and
        ''' FromString replaces it, so each holds whatever the last call left. GetSize and the two
        ''' ByteArrayToString helpers read only their size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        'Constructor
        Sub New(dummy As String)
            ' The dummy argument is never read. A structure cannot declare a parameterless Sub
            ' New, so this overload is the one that creates Tag and ExtraData, and FromString
            ' calls it with Nothing.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
        ''' <summary>
        ''' This trims and upper-cases the argument first, as AsString and FromString do. A value
        ''' such as " qdbi " gets the long size here and the long layout there. Any other value
        ''' means the compact size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            'Both 'QDBI' and MPE are handled.  
            'DataFormatString is used to determine if the string is QDBI Long ascii or MPE. 

            If Trim(UCase(DataFormatString)) = "QDBI" Then 
                Try
                    ' Returns 84 bytes for the long layout.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Returns 62 bytes for the compact layout. An empty or Nothing format name
                    ' ends up here too, because it never equals "QDBI".
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


        End Function

        ''' <summary>
        ''' Writes this record's fields into the shared layout chosen by DataFormatString and
        ''' returns that layout's string image. The length is fixed by the layout, 84 for "QDBI" and
        ''' 62 otherwise, not by the field values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim dfs As String = Trim(UCase(DataFormatString))

            'Both 'QDBI' and MPE are handled.  
            'DataFormatString is used to determine if the string is QDBI Long ascii or MPE. 
            If dfs = "QDBI" Then
                Try
                    With sQDBIInt
                        ' In this branch the dates go through VBDateToHPUnsignedNum into the
                        ' 8-character fields.
                        .TxazretEffDate = QSSHPNET.VBDateToHPUnsignedNum(Me.TxazretEffDate)
                        .TxazretAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.TxazretAuditDate)
                        If TxazretAuditId IsNot Nothing Then
                            ' PadRight only lengthens a string: "AB" becomes "AB" plus six spaces,
                            ' while a value longer than 8 reaches VBStrToHPStr unchanged with
                            ' width 8. A Nothing AuditId is written as eight spaces.
                            .TxazretAuditId = QSSHPNET.VBStrToHPStr(Me.TxazretAuditId.PadRight(8), 8)
                        Else
                            .TxazretAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If TxazretComment IsNot Nothing Then
                            .TxazretComment = QSSHPNET.VBStrToHPStr(Me.TxazretComment.PadRight(30), 30)
                        Else
                            .TxazretComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Every rate in both branches is converted with the same 0 and 6
                        ' arguments, and the reading side passes 6 as well.
                        .TxazretCeRate = QSSHPNET.VarToHPUnsignedNum(Me.TxazretCeRate, 0, 6)
                        .TxazretCrRate = QSSHPNET.VarToHPUnsignedNum(Me.TxazretCrRate, 0, 6)
                        .TxazretLtdERate = QSSHPNET.VarToHPUnsignedNum(Me.TxazretLtdERate, 0, 6)
                        .TxazretLtdRRate = QSSHPNET.VarToHPUnsignedNum(Me.TxazretLtdRRate, 0, 6)
                        .TxazretACRRate = QSSHPNET.VarToHPUnsignedNum(Me.TxazretACRRate, 0, 6)

                    End With

                   ' The values were written into the shared sQDBIInt itself, so its AsString
                   ' marshals them. The next AsString or FromString call on any TXAZRET overwrites
                   ' them.
                   Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try 

            Else 
                Try
                    With sHPInt

                        ' The compact branch converts dates with VBDateToCOMP into 4-character
                        ' fields and pads AuditId to 4 instead of 8. The comment keeps a width of
                        ' 30 in both layouts.
                        .TxazretEffDate = QSSHPNET.VBDateToCOMP(Me.TxazretEffDate)
                        .TxazretAuditDate = QSSHPNET.VBDateToCOMP(Me.TxazretAuditDate)
                        If TxazretAuditId IsNot Nothing Then
                            .TxazretAuditId = QSSHPNET.VBStrToHPStr(Me.TxazretAuditId.PadRight(4), 4)
                        Else
                            .TxazretAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If TxazretComment IsNot Nothing Then
                            .TxazretComment = QSSHPNET.VBStrToHPStr(Me.TxazretComment.PadRight(30), 30)
                        Else
                            .TxazretComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The rates use VarToCOMP into 4-character fields here, where the long
                        ' branch uses 6-character fields.
                        .TxazretCeRate = QSSHPNET.VarToCOMP(Me.TxazretCeRate, 0, 6)
                        .TxazretCrRate = QSSHPNET.VarToCOMP(Me.TxazretCrRate, 0, 6)
                        .TxazretLtdERate = QSSHPNET.VarToCOMP(Me.TxazretLtdERate, 0, 6)
                        .TxazretLtdRRate = QSSHPNET.VarToCOMP(Me.TxazretLtdRRate, 0, 6)
                        .TxazretACRRate = QSSHPNET.VarToCOMP(Me.TxazretACRRate, 0, 6)

                    End With

                   Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


        End Function

        ''' <summary>
        ''' Returns a new TXAZRET, and the instance it is called on is neither read nor changed. The
        ''' parsed layout is stored in the shared field first, and then each char array becomes a
        ''' string and goes through the reverse converter.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXAZRET 

            Try 
                Dim lTXAZRET As New TXAZRET(Nothing) 
                Dim dfs As String = Trim(UCase(DataFormatString))

                If dfs = "QDBI" Then  'QDBI
                    ' sQDBIInt.FromString uses sQDBIInt only for its size and type. Assigning the
                    ' result back makes the parsed fields available below and replaces what
                    ' AsString last left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With lTXAZRET
                        ' New String rebuilds each field's exact-width text, for example 8
                        ' characters per date, before it is converted.
                        .TxazretEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxazretEffDate)) 
                        .TxazretAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxazretAuditDate)) 
                        .TxazretAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxazretAuditId)) 
                        .TxazretComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxazretComment)) 
                        .TxazretCeRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxazretCeRate), 6) 
                        .TxazretCrRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxazretCrRate), 6) 
                        .TxazretLtdERate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxazretLtdERate), 6) 
                        .TxazretLtdRRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxazretLtdRRate), 6) 
                        .TxazretACRRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxazretACRRate), 6) 

                    End With
                Else  'MPE

                    ' This is the compact reading path; any format name other than "QDBI" lands
                    ' here, including Nothing.
                    sHPInt = sHPInt.FromString(str)
                    With lTXAZRET
                        ' Dates come back through COMPToVBDate from the 4-character fields, the
                        ' reverse of VBDateToCOMP in AsString.
                        .TxazretEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxazretEffDate)) 
                        .TxazretAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxazretAuditDate)) 
                        .TxazretAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxazretAuditId)) 
                        .TxazretComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxazretComment)) 
                        ' The rates use COMPToVar with 6, the same second argument the QDBI branch
                        ' passes to HPUnsignedNumToVar.
                        .TxazretCeRate = QSSHPNET.COMPToVar(New String(sHPInt.TxazretCeRate), 6) 
                        .TxazretCrRate = QSSHPNET.COMPToVar(New String(sHPInt.TxazretCrRate), 6) 
                        .TxazretLtdERate = QSSHPNET.COMPToVar(New String(sHPInt.TxazretLtdERate), 6) 
                        .TxazretLtdRRate = QSSHPNET.COMPToVar(New String(sHPInt.TxazretLtdRRate), 6) 
                        .TxazretACRRate = QSSHPNET.COMPToVar(New String(sHPInt.TxazretACRRate), 6) 

                    End With
                End If 

                Return lTXAZRET
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXAZRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Serializes this instance and never reads obj, so another record must be serialized
        ''' through its own instance.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is a boxed copy of a new TXAZRET, so callers must unbox it with CType before
        ''' reading its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


    End Structure

End Class
