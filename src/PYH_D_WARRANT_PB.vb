' Holds one record as public .NET fields and converts it to and from a fixed-width string in one
' of two layouts, chosen by a format name: "QDBI" selects QDBIStruct and anything else selects
' HPStruct. AsString writes each field through a QSSHPNET converter into the shared sQDBIInt or
' sHPInt, then has that structure marshal itself to a string. FromString reverses this, filling
' the shared structure from the string and decoding its character arrays into a new
' PYH_D_WARRANT_PB. Because those scratch structures are Shared, every conversion by any instance
' overwrites them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PYH_D_WARRANT_PB : Implements IMasterfileRetriever

        'Required by interface.  This object is not bound.
        Public Tag As Object
        ''' <summary>
        ''' Set only by the dummy constructor; a value made with the default structure initializer
        ''' leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Shared scratch records: AsString fills their fields before serializing and FromString
        ''' replaces them with the parsed value, so they hold the last record converted by any
        ''' instance, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        Public IsDirty As Boolean

        ''' <summary>
        ''' The string fields may be Nothing, in which case AsString writes spaces of the field's
        ''' width.
        ''' </summary>
        Public DwpWrNo As String
        Public DwpData As String
        Public DwpAuditId As String
        Public DwpAuditDate As Date
        Public DwpAuditTime As Integer

        ''' <summary>
        ''' The argument is ignored; it exists because a Visual Basic structure cannot declare a
        ''' parameterless Sub New, and FromString calls it with Nothing to get a value whose Tag and
        ''' ExtraData are set.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this trims and upper-cases the argument first, so "qdbi"
        ''' or " QDBI" returns the QDBI size; Nothing returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim oRetVal As Integer
            ' Returns Marshal.SizeOf of the shared scratch value, so the record type decides the
            ' length; HPStruct's field widths add up to 1468 characters.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    oRetVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    oRetVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return oRetVal
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim oRetString As String
            ' Normalizing once here makes the branch ignore case and surrounding spaces; any value
            ' other than QDBI, including an empty string, takes the HP branch.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' With on a Shared field edits that field in place, so these assignments stay
                    ' in sQDBIInt after the method returns.
                    With sQDBIInt
                        ' Each string is padded to its field width before conversion; for example
                        ' DwpWrNo "A12" becomes "A12" followed by five spaces, and a Nothing value
                        ' becomes eight spaces.
                        If DwpWrNo IsNot Nothing Then
                            .DwpWrNo = CType(QSSHPNET.VBStrToHPStr(DwpWrNo.PadRight(8), 8), Char())
                        Else
                            .DwpWrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DwpData IsNot Nothing Then
                            ' The QDBI layout gives DwpData 2048 characters and DwpAuditId 8,
                            ' against 1448 and 4 in HPStruct, so the same value serializes to
                            ' different lengths per format.
                            .DwpData = CType(QSSHPNET.VBStrToHPStr(DwpData.PadRight(2048), 2048), Char())
                        Else
                            .DwpData = CType(QSSHPNET.VBStrToHPStr(Space(2048), 2048), Char())
                        End If
                        If DwpAuditId IsNot Nothing Then
                            .DwpAuditId = CType(QSSHPNET.VBStrToHPStr(DwpAuditId.PadRight(8), 8), Char())
                        Else
                            .DwpAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Date and time use the unsigned-number converters here and the COMP
                        ' converters in the HP branch; FromString decodes each layout with the
                        ' matching pair.
                        .DwpAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DwpAuditDate), Char())
                        .DwpAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DwpAuditTime, 8, 0), Char())
                    End With
                    ' Serializes only after every field is set, because AsString reads whatever
                    ' the shared structure holds at this moment.
                    oRetString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Same steps as the QDBI branch with HPStruct widths: 8, 1448 and 4, then
                    ' 4-character COMP slots for date and time.
                    With sHPInt
                        If DwpWrNo IsNot Nothing Then
                            .DwpWrNo = CType(QSSHPNET.VBStrToHPStr(DwpWrNo.PadRight(8), 8), Char())
                        Else
                            .DwpWrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DwpData IsNot Nothing Then
                            .DwpData = CType(QSSHPNET.VBStrToHPStr(DwpData.PadRight(1448), 1448), Char())
                        Else
                            .DwpData = CType(QSSHPNET.VBStrToHPStr(Space(1448), 1448), Char())
                        End If
                        If DwpAuditId IsNot Nothing Then
                            .DwpAuditId = CType(QSSHPNET.VBStrToHPStr(DwpAuditId.PadRight(4), 4), Char())
                        Else
                            .DwpAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .DwpAuditDate = CType(QSSHPNET.VBDateToCOMP(DwpAuditDate), Char())
                        .DwpAuditTime = CType(QSSHPNET.VarToCOMP(DwpAuditTime, 8, 0), Char())
                    End With
                    oRetString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Reached only when the chosen branch succeeded.
            Return oRetString
        End Function

        ''' <summary>
        ''' Ignores Me's fields: it parses str into a fresh value built with the dummy constructor,
        ''' so Tag and ExtraData on the result are new, empty objects.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_WARRANT_PB
            Dim oRetVal As PYH_D_WARRANT_PB
            Try
                Dim oNew As New PYH_D_WARRANT_PB(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The internal FromString returns a new structure, which replaces the shared
                    ' sQDBIInt; each Char array is then turned into a String before QSSHPNET
                    ' decodes it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    oNew.DwpWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwpWrNo))
                    oNew.DwpData = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwpData))
                    oNew.DwpAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwpAuditId))
                    oNew.DwpAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwpAuditDate))
                    ' CInt converts the decoded value; a result beyond Integer range raises
                    ' OverflowException, which the Catch below rethrows as an
                    ' ApplicationException.
                    oNew.DwpAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DwpAuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    oNew.DwpWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwpWrNo))
                    oNew.DwpData = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwpData))
                    oNew.DwpAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwpAuditId))
                    ' HP dates and times are decoded with the COMP converters, matching the
                    ' encoders AsString uses for this layout.
                    oNew.DwpAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwpAuditDate))
                    oNew.DwpAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.DwpAuditTime), 0))
                End If
                oRetVal = oNew
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return oRetVal
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the value serialized is always Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Me is ignored; the new structure is boxed so it can be returned as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Private Partial Structure HPStruct
            ''' <summary>
            ''' Field order is the record order; at the widths below the character offsets are
            ''' DwpWrNo 0 to 7, DwpData 8 to 1455, DwpAuditId 1456 to 1459, DwpAuditDate 1460 to
            ''' 1463 and DwpAuditTime 1464 to 1467.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwpWrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=1448)>
            Friend DwpData As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwpAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwpAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwpAuditTime As Char()

            ''' <summary>
            ''' Marshals this record to unmanaged memory and maps each copied byte to one character,
            ''' so the string is exactly Marshal.SizeOf(Me) long.
            ''' </summary>
            Friend Function AsString() As String
                Dim oRetString As String
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim buffer As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' allocate a byte array for reading the data from the struct
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    ' allocate unmanaged memory to hold the struct
                    ' copy the struct to unmanaged memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy the struct from unmanaged memory to the byte array
                        Marshal.Copy(ptr, buffer, 0, iLen)
                        ' free the unmanaged memory buffer
                    Finally
                        ' Frees the block on every path, including when StructureToPtr throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Convert byte array to string
                    oRetString = ByteArrayToString(buffer)
                Catch ex As Exception
                    ' The dialog blocks until dismissed; the exception that follows keeps only the
                    ' original's text, not the original as inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetString
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to the length of this record, because
            ''' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim oRetVal As HPStruct
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' With fields totaling 1468 characters, a 1000-character str is padded from
                    ' offset 1000 onward, so the end of DwpData and all three audit fields read as
                    ' spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim rStruct As HPStruct
                    rStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' Freed once PtrToStructure has produced rStruct; Me is left unchanged.
                    Marshal.FreeHGlobal(ptr)
                    oRetVal = rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetVal
            End Function
        End Structure

    End Structure

End Class
