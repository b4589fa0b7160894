' Maps employee cross-reference records between a field-based structure and fixed-width text
' records in two layouts, chosen by a format string: "QDBI", or the default layout for any other
' value. Public AsString copies each field into a shared layout structure using conversion
' helpers, and the layout's own AsString marshals it to unmanaged memory and reads it back as
' text, one character per byte. FromString runs the other way: it parses text into the shared
' layout and converts each fixed-width char array back into a field. ObjectToString and
' StringToObject only forward to these two. The job function structure declares the same fields,
' shared buffers and constructor, and the ACH distribution part holds a UTF-16 encoder.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data.OleDb

Partial Public Class PERPAY

#Region "Employee ACH Distribution"
    ''' <summary>
    ''' The EMP_ACH_DISTRIBUTION structure contains employee ach distribution records.
    ''' <para />Maintained By: Payroll - Computer Operations
    ''' </summary>
    Partial Public Structure EMP_ACH_DISTRIBUTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which defaults to UTF-16 little-endian, so each
            ''' character becomes two bytes: a 4-character string gives an 8-byte array.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' The message box is modal, so the exception below is raised only after the
                    ' user dismisses it. The original exception reaches the caller only as text in
                    ' the new message, not as an inner exception.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'QDBIStruct
    End Structure 'EMP_ACH_DISTRIBUTION
#End Region

#Region "Employee Cross Reference"

    ''' <summary>
    ''' The EMP_XREF structure contains employee cross-reference records.
    ''' <para> </para><para> </para><para> </para>Maintained By: 
    ''' </summary>
    Public Structure EMP_XREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary />
        Public Tag As Object
        ''' <summary />
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary />
        Public IsDirty As Boolean

        ''' <summary />
        Public ExrIdType As String
        ''' <summary>[Max Length=2] </summary>
        Public ExrDiNo As String
        ''' <summary />
        Public ExrSsn0 As Integer
        ''' <summary />
        Public ExrSsn As Integer
        ''' <summary>[Max Length=20] </summary>
        Public ExrIdValue As String
        ''' <summary>[Max Length=8] </summary>
        Public ExrAuditId As String
        ''' <summary />
        Public ExrAuditDate As Date
        ''' <summary />
        Public ExrAuditTime As Integer

#Region " Add-on Functional methods "

        ''' <summary>
        ''' This buffer is shared by every EMP_XREF instance, and each AsString or FromString call
        ''' overwrites it before reading it. Its contents therefore have meaning only within one
        ''' call. Both AsString paths assign every field, so nothing from an earlier record reaches
        ''' the output.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        ''' <summary>
        ''' QDBI counterpart of the buffer above, used in the same way. GetSize measures both
        ''' buffers without filling them.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct()

        ''' <summary>
        ''' A structure can't declare a parameterless constructor, so this one takes an argument it
        ''' ignores. It ensures Tag and ExtraData are non-null, which a default-initialized EMP_XREF
        ''' does not. FromString builds its result this way.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub 'New

        ''' <summary>
        ''' Returns the marshaled size of the chosen layout. The check trims and upper-cases the
        ''' format, so " qdbi " selects QDBI, and any other value, including Nothing, selects the
        ''' default layout. The declared field widths add up to 60 characters for QDBI and 68 for
        ''' the default layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Begin Execution
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two catch blocks differ only in their label, GetSizeQDBI or GetSizeMPE,
                    ' which names the branch that failed.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function 'GetSize


        ''' <summary>
        ''' Serializes this record into one fixed-width text record, choosing the layout by the same
        ''' trimmed, case-insensitive rule as GetSize. Each string field is right-padded to its
        ''' width, and Nothing becomes all spaces. PadRight never shortens a string, so a longer
        ''' value reaches the conversion helper at full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Begin Execution
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        If Not (Me.ExrIdType) Is Nothing Then
                            sQDBIInt.ExrIdType = VBStrToHPStr(Me.ExrIdType.PadRight(4), 4)
                        Else
                            sQDBIInt.ExrIdType = VBStrToHPStr(Space(4), 4)
                        End If

                        If Not (Me.ExrDiNo) Is Nothing Then
                            ' QDBI stores the division number in 3 characters rather than 2,
                            ' widened with "0" by InflateString. FromString narrows it back to 2
                            ' with DeflateString, using the same fill character.
                            sQDBIInt.ExrDiNo = InflateString(Me.ExrDiNo.PadRight(3), 3, "0", False)
                        Else
                            sQDBIInt.ExrDiNo = InflateString(Space(3), 3, "0", False)
                        End If

                        ' Numbers go through VarToHPUnsignedNum with width 9 and 0 as the third
                        ' argument, matching the 9-character ExrSsn field. QDBI has no ExrSsn0
                        ' field, so that value is not written in this layout.
                        sQDBIInt.ExrSsn = VarToHPUnsignedNum(Me.ExrSsn, 9, 0)

                        If Not (Me.ExrIdValue) Is Nothing Then
                            sQDBIInt.ExrIdValue = VBStrToHPStr(Me.ExrIdValue.PadRight(20), 20)
                        Else
                            sQDBIInt.ExrIdValue = VBStrToHPStr(Space(20), 20)
                        End If

                        If Not (Me.ExrAuditId) Is Nothing Then
                            sQDBIInt.ExrAuditId = VBStrToHPStr(Me.ExrAuditId.PadRight(8), 8)
                        Else
                            sQDBIInt.ExrAuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        ' The date goes through its own helper into the 8-character ExrAuditDate
                        ' field, and no width argument is passed.
                        sQDBIInt.ExrAuditDate = VBDateToHPUnsignedNum(Me.ExrAuditDate)

                        ' Width 8 matches the 8-character ExrAuditTime field of this layout.
                        sQDBIInt.ExrAuditTime = VarToHPUnsignedNum(Me.ExrAuditTime, 8, 0)

                        ' The shared buffer is marshaled to text only after all seven of its
                        ' fields are set.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any format other than QDBI, including a misspelled one, reaches this branch and
                ' uses the 68-character default layout.
                Case Else
                    Try
                        If Not (Me.ExrIdType) Is Nothing Then
                            sHPInt.ExrIdType = VBStrToHPStr(Me.ExrIdType.PadRight(4), 4)
                        Else
                            sHPInt.ExrIdType = VBStrToHPStr(Space(4), 4)
                        End If

                        If Not (Me.ExrDiNo) Is Nothing Then
                            ' In this layout the division number is a plain 2-character text
                            ' field, so no zero fill is applied.
                            sHPInt.ExrDiNo = VBStrToHPStr(Me.ExrDiNo.PadRight(2), 2)
                        Else
                            sHPInt.ExrDiNo = VBStrToHPStr(Space(2), 2)
                        End If

                        ' The default layout carries both ExrSsn0 and ExrSsn, each 9 characters
                        ' wide.
                        sHPInt.ExrSsn0 = VarToHPUnsignedNum(Me.ExrSsn0, 9, 0)

                        sHPInt.ExrSsn = VarToHPUnsignedNum(Me.ExrSsn, 9, 0)

                        If Not (Me.ExrIdValue) Is Nothing Then
                            sHPInt.ExrIdValue = VBStrToHPStr(Me.ExrIdValue.PadRight(20), 20)
                        Else
                            sHPInt.ExrIdValue = VBStrToHPStr(Space(20), 20)
                        End If

                        If Not (Me.ExrAuditId) Is Nothing Then
                            sHPInt.ExrAuditId = VBStrToHPStr(Me.ExrAuditId.PadRight(8), 8)
                        Else
                            sHPInt.ExrAuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        sHPInt.ExrAuditDate = VBDateToHPUnsignedNum(Me.ExrAuditDate)

                        sHPInt.ExrAuditTime = VarToHPUnsignedNum(Me.ExrAuditTime, 8, 0)

                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select 'DataFormatString
        End Function 'AsString


        ''' <summary>
        ''' Parses one text record into a new EMP_XREF. The instance it is called on supplies only
        ''' access to the shared buffers, so its own fields, Tag and ExtraData are not carried over.
        ''' The result gets fresh Tag and ExtraData from the constructor, and IsDirty stays False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As EMP_XREF
            ' Begin Execution
            Try
                Dim retStruct As New EMP_XREF(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parse result is written back into the shared buffer, replacing
                        ' whatever the last call left there, and the fields are read from it
                        ' straight away.
                        sQDBIInt = sQDBIInt.FromString(str)

                        retStruct.ExrIdType = HPStrToVBStr(New String(sQDBIInt.ExrIdType))
                        ' Reverses the QDBI widening, taking the 3-character zero-filled division
                        ' number back to 2 characters.
                        retStruct.ExrDiNo = DeflateString(New String(sQDBIInt.ExrDiNo), 2, "0", True)
                        ' QDBI has no ExrSsn0, so a record read in this layout keeps ExrSsn0 = 0.
                        ' Writing that record in the default layout then passes 0 for that field.
                        retStruct.ExrSsn = HPUnsignedNumToVar(New String(sQDBIInt.ExrSsn), 0)
                        retStruct.ExrIdValue = HPStrToVBStr(New String(sQDBIInt.ExrIdValue))
                        retStruct.ExrAuditId = HPStrToVBStr(New String(sQDBIInt.ExrAuditId))
                        retStruct.ExrAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.ExrAuditDate))
                        retStruct.ExrAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.ExrAuditTime), 0)

                    ' In the default layout all eight fields are read, including ExrSsn0.
                    Case Else
                        sHPInt = sHPInt.FromString(str)

                        retStruct.ExrIdType = HPStrToVBStr(New String(sHPInt.ExrIdType))
                        retStruct.ExrDiNo = HPStrToVBStr(New String(sHPInt.ExrDiNo))
                        retStruct.ExrSsn0 = HPUnsignedNumToVar(New String(sHPInt.ExrSsn0), 0)
                        retStruct.ExrSsn = HPUnsignedNumToVar(New String(sHPInt.ExrSsn), 0)
                        retStruct.ExrIdValue = HPStrToVBStr(New String(sHPInt.ExrIdValue))
                        retStruct.ExrAuditId = HPStrToVBStr(New String(sHPInt.ExrAuditId))
                        retStruct.ExrAuditDate = HPUnsignedNumToVBDate(New String(sHPInt.ExrAuditDate))
                        retStruct.ExrAuditTime = HPUnsignedNumToVar(New String(sHPInt.ExrAuditTime), 0)
                End Select 'DataFormatString

                Return retStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function 'FromString

        ''' <summary>
        ''' The obj argument is ignored and the result always comes from this instance's own fields.
        ''' Call it on the record that should be serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Ignores this instance's data in the same way and returns a new record built from str,
        ''' typed as the interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            'Convert string to object
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The default record layout is eight fixed-size char arrays marshaled inline in
        ''' declaration order, with widths 4, 2, 9, 9, 20, 8, 8 and 8, for 68 characters in all.
        ''' Field order and the SizeConst values define the record format, so changing either shifts
        ''' every later field in the text.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ExrIdType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ExrDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend ExrSsn0 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend ExrSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ExrIdValue As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditTime As Char()

            ''' <summary>
            ''' Copies the structure into unmanaged memory with StructureToPtr, then copies those
            ''' bytes into a managed array of the same size. The Finally block releases the memory
            ''' even if a copy fails. The bytes are then turned into text, one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, sz)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString

            ''' <summary>
            ''' Pads the input to the structure size so the unmanaged buffer from
            ''' StringToHGlobalAnsi holds at least as many bytes as PtrToStructure reads. For
            ''' example, a 50-character input gains 18 trailing spaces. Characters past that size
            ''' are ignored, because only the structure's size is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    Dim retStruct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType()), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString

            ''' <summary>
            ''' Maps each byte to a character with Chr, so the output is as long as the byte count,
            ''' and bytes above 127 are read through the current ANSI code page. A Nothing array
            ''' yields a string of spaces as long as the default layout's marshaled size, since
            ''' Space(1) converts to a single space character.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), sz)
                    End If

                    Dim s As String = ""
                    For Each c As Byte In byteArray
                        s += Chr(c).ToString()
                    Next

                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' Encodes text as UTF-16, two bytes per character, whereas ByteArrayToString maps one
            ''' byte to one character, so the two are not inverses of each other.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'HPStruct

        ''' <summary>
        ''' The QDBI layout has seven fields with widths 4, 3, 9, 20, 8, 8 and 8, for 60 characters.
        ''' It has no ExrSsn0 and a 3-character division number. Its members mirror HPStruct's and
        ''' differ only in the type they marshal.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ExrIdType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend ExrDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend ExrSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ExrIdValue As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ExrAuditTime As Char()

            ''' <summary>
            ''' Same marshaling path as HPStruct.AsString, applied to the 60-character QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, sz)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString

            ''' <summary>
            ''' Same parsing as HPStruct.FromString, but to the QDBI size: a 40-character input is
            ''' padded with 20 spaces to reach 60.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    Dim retStruct As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString

            ''' <summary>
            ''' Same byte-per-character mapping as in HPStruct. A Nothing array yields spaces as
            ''' long as the QDBI layout's size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), sz)
                    End If

                    Dim s As String = ""
                    For Each c As Byte In byteArray
                        s += Chr(c).ToString()
                    Next

                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' UTF-16 encoder identical to HPStruct's, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>EMP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'QDBIStruct

#End Region 'Add-on Functional methods

    End Structure 'EMP_XREF
#End Region

#Region "Job Functions"

    ''' <summary>
    ''' The JOB_FUNCTION structure contains job function records.
    ''' <para>This structure is intended as a lookup table, with a reference only to the MASTER structure. </para><para>Maintained By: Payroll - Computer Operations</para><para>Used By: Long Term Care and Time Collection Application</para><para>Retrieval Key Field name: JbfDist</para><para>Retrieval Key Field description:  Employee's Location</para>
    ''' </summary>
    Partial Public Structure JOB_FUNCTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary />
        Public Tag As Object
        ''' <summary />
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary />
        Public IsDirty As Boolean

        ''' <summary>[Max Length=1] ---- Primary key [Mfk1]</summary>
        Public JbfDist As String
        ''' <summary>[Max Length=3] ---- Primary key [Mfk1]</summary>
        Public JbfFunction As String
        ''' <summary>[Max Length=30] </summary>
        Public JbfName As String
        ''' <summary>[Max Length=12] </summary>
        Public JbfNameAbbr As String
        ''' <summary>[Max Length=8] </summary>
        Public JbfAuditId As String
        ''' <summary />
        Public JbfAuditDate As Date
        ''' <summary />
        Public JbfAuditTime As Integer

        ''' <summary>
        ''' One buffer per layout, created once for the JOB_FUNCTION type and shared by all its
        ''' instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

        ''' <summary>
        ''' As in EMP_XREF, the argument is ignored and only Tag and ExtraData are set. The key,
        ''' name and audit ID fields stay Nothing, and the audit date and time keep their default
        ''' values.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub 'New

    End Structure 'JOB_FUNCTION
#End Region

End Class 'PERPAY
