' Converts employee in-service records between this structure's typed fields and fixed-width
' character records in two layouts: a QDBI layout, and an HP MPE layout used for any other format
' string. AsString encodes each field with a QSSHPNET converter into a private layout structure,
' then marshals that structure to bytes, one character per byte. FromString does the reverse: it
' copies the string into unmanaged memory, reads it back as the layout structure and decodes each
' field into a new D_EMP_INSERVICE. The layout buffers are Shared, so every instance writes and
' reads the same two buffers, and each conversion fills or replaces its buffer before using it.
' ObjectToString and StringToObject expose the same two conversions through IMasterfileRetriever,
' and GetSize reports a layout's record length. The D_EMP_EXPERIENCE part supplies the same
' string-to-record and byte helpers for that structure's QDBI layout.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
#Region "Structures"
    Partial Public Structure D_EMP_EXPERIENCE
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "Binary"
#Region "QDBI Binary"
        Partial Private Structure QDBIStruct
            'Binary structure of QDBI data format
            Friend Function FromString(ByVal str As String) As D_EMP_EXPERIENCE.QDBIStruct
                Try
                    Dim NewRec_size As Integer = Marshal.SizeOf(Me) 'get the record size
                    Dim MemPointer As System.IntPtr 'tool to manupilate memory pointer
                    ' When str is Nothing it is passed through unpadded. Otherwise PadRight only
                    ' lengthens, so a longer str is copied whole and PtrToStructure reads just its
                    ' first NewRec_size bytes.
                    MemPointer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NewRec_size))) 'Pointer to string
                    Dim NewRec_index As D_EMP_EXPERIENCE.QDBIStruct
                    ' As in the HP layout, a shorter str is padded with spaces to a full QDBI record
                    ' before it is read into the structure.
                    NewRec_index = CType(Marshal.PtrToStructure(MemPointer, Me.GetType), D_EMP_EXPERIENCE.QDBIStruct)
                    ' PtrToStructure copies the bytes into a new managed structure, so the block
                    ' allocated by StringToHGlobalAnsi can be freed before the value is returned.
                    Marshal.FreeHGlobal(MemPointer)
                    Return NewRec_index
                Catch ex As Exception
                    ' The error is shown in a message box and then rethrown as an
                    ' ApplicationException with the same text, so callers still see the failure;
                    ' every Catch in this file follows this pattern.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'Convert the QDBI binary array into a string
                Try
                    ' RecSize is only needed when byteArray is Nothing, where a blank record of
                    ' the layout's full length is returned instead of an empty string.
                    Dim RecSize As Integer = Marshal.SizeOf(sQDBIInt) 'get the record size
                    Dim rtnString As String
                    If byteArray Is Nothing Then
                        rtnString = New String(CChar(Space(1)), RecSize)
                        Return rtnString
                    Else
                        Dim sb As New System.Text.StringBuilder
                        ' Each byte becomes exactly one character through Chr, so the string is as
                        ' long as the array.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Convert the Master record string into binary for write
                Try
                    ' UnicodeEncoding writes two bytes per character, so the array is twice the
                    ' string's length, unlike ByteArrayToString, which maps one byte to one
                    ' character.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region
    End Structure
#End Region

    '------------------------------------------------------------
#Region "Structure D_EMP_INSERVICE"
    Partial Public Structure D_EMP_INSERVICE
        Implements TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The dummy argument is never read; it is there because a Visual Basic structure cannot
        ''' declare a parameterless constructor. A value made with New D_EMP_INSERVICE() or by
        ''' default leaves Tag and ExtraData as Nothing, while values returned by FromString always
        ''' have both set.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
#Region "Variable declarations"

        Public IsDirty As Boolean          'This flag set to true to indicate that it needs to be written

        Dim DiSsn As String
        ''' <summary>
        ''' Ssn0 and DiNo are written only in the MPE branch of AsString; the QDBI branch leaves
        ''' them out of the record.
        ''' </summary>
        Dim Ssn0 As Integer
        Dim Ssn As Integer
        Dim DiNo As String
        Dim InsComponent As Integer
        Dim DateStart As Date
        Dim DateEnd As Date
        Dim Institution As Integer
        Dim InserviceHours As Double
        Dim Subject As String
        Dim AuditId As String
        Dim AuditDate As Date
        Dim AuditTime As Integer

#End Region
#Region "GetSize of the Data structure"
        ''' <summary>
        ''' Any value other than QDBI, including an empty or Nothing string, gives the MPE size,
        ''' which is 56 for the HPStruct below.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Returns the size of the datastructure.  Used to allocate
            Dim rtnInteger As Integer
            ' This test trims and upper-cases, like the one in AsString and FromString, so
            ' "qdbi" or " QDBI" return the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared buffer gives the unmanaged record length built
                    ' from the MarshalAs sizes, not the size of the managed structure.
                    rtnInteger = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else 'MPE
                Try
                    rtnInteger = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return rtnInteger
        End Function
#End Region
#Region "ValueToString (write out the record)"

        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim rtnString As String

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing string field is replaced by spaces of the field's width.
                            ' PadRight never shortens, so a longer value reaches the converter at
                            ' full length together with the width argument.
                            If DiSsn IsNot Nothing Then
                                ' The QDBI layout gives DiSsn three characters and converts it
                                ' with InflateString and a "0" fill argument, whereas the MPE
                                ' branch uses two characters and VBStrToHPStr.
                                .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' Numeric fields are passed with a digit count and a decimal count:
                            ' Ssn as 9 digits with 0 decimals, and InserviceHours as 5 digits with
                            ' 2 decimals in the QDBI signed form.
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                            .InsComponent = CType(QSSHPNET.VarToHPUnsignedNum(InsComponent, 8, 0), Char())
                            .DateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStart), Char())
                            .DateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnd), Char())
                            .Institution = CType(QSSHPNET.VarToHPUnsignedNum(Institution, 6, 0), Char())
                            .InserviceHours = CType(QSSHPNET.VarToQDBISignedNum(InserviceHours, 5, 2), Char())
                            If Subject IsNot Nothing Then
                                .Subject = CType(QSSHPNET.VBStrToHPStr(Subject.PadRight(4), 4), Char())
                            Else
                                .Subject = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If AuditId IsNot Nothing Then
                                ' AuditId takes eight characters in the QDBI layout but four in
                                ' the MPE layout.
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())

                            ' The record string comes from the QDBI structure's own AsString,
                            ' after every field set above has been written into the shared buffer.
                            rtnString = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try


                ' Any format other than QDBI, including an empty or Nothing string, takes this MPE
                ' branch.
                Case Else 'MPE
                    Try
                        ' All thirteen HPStruct fields are assigned below, so nothing from an
                        ' earlier record left in the shared buffer reaches the output.
                        With sHPInt
                            If DiSsn IsNot Nothing Then
                                .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                            Else
                                .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                            If DiNo IsNot Nothing Then
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                            Else
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .InsComponent = CType(QSSHPNET.VarToHPUnsignedNum(InsComponent, 8, 0), Char())
                            ' Dates and AuditTime go into 4-character COMP fields, and hours into
                            ' a 4-character COMP3 field, matching the SizeConst values in
                            ' HPStruct.
                            .DateStart = CType(QSSHPNET.VBDateToCOMP(DateStart), Char())
                            .DateEnd = CType(QSSHPNET.VBDateToCOMP(DateEnd), Char())
                            .Institution = CType(QSSHPNET.VarToHPUnsignedNum(Institution, 6, 0), Char())
                            .InserviceHours = CType(QSSHPNET.VarToCOMP3(InserviceHours, 5, 2), Char())
                            If Subject IsNot Nothing Then
                                .Subject = CType(QSSHPNET.VBStrToHPStr(Subject.PadRight(4), 4), Char())
                            Else
                                .Subject = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())

                            ' The returned string has one character per byte of the marshaled
                            ' structure, so it is 56 characters long.
                            rtnString = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
            ' rtnString is always assigned when this line is reached, because each branch either
            ' sets it or throws.
            Return rtnString
        End Function
#End Region
#Region "StringToValues"
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_INSERVICE
            Try
                ' The result is a new value built from the shared buffer, so Me is not changed;
                ' passing Nothing to New makes sure Tag and ExtraData are created.
                Dim lEmp As New PERPAY.D_EMP_INSERVICE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared buffer is replaced by the parsed record before any of its
                        ' fields is decoded.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' DeflateString receives width 2 and fill "0" for the three-character
                            ' QDBI field; Ssn0 is not set in this branch and stays 0.
                            lEmp.DiSsn = QSSHPNET.DeflateString(.DiSsn, 2, "0", True)
                            lEmp.Ssn = QSSHPNET.HPUnsignedNumToVar(.Ssn, 0)
                            lEmp.DiNo = QSSHPNET.DeflateString(.DiSsn, 2, "0", True)
                            lEmp.InsComponent = QSSHPNET.HPUnsignedNumToVar(.InsComponent, 0)
                            lEmp.DateStart = QSSHPNET.HPUnsignedNumToVBDate(.DateStart)
                            lEmp.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(.DateEnd)
                            lEmp.Institution = QSSHPNET.HPUnsignedNumToVar(.Institution, 0)
                            ' The decimal count 2 matches the 5,2 used by VarToQDBISignedNum in
                            ' AsString.
                            lEmp.InserviceHours = QSSHPNET.QDBISignedNumToVar(.InserviceHours, 2)
                            lEmp.Subject = QSSHPNET.HPStrToVBStr(.Subject)
                            lEmp.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
                            lEmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(.AuditDate)
                            lEmp.AuditTime = QSSHPNET.HPUnsignedNumToVar(.AuditTime, 0)
                        End With

                    Case Else
                        ' The MPE record is parsed into the shared sHPInt buffer, which is then
                        ' decoded field by field with the inverse of each converter used in
                        ' AsString's MPE branch.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            lEmp.DiSsn = QSSHPNET.HPStrToVBStr(.DiSsn)
                            lEmp.Ssn0 = QSSHPNET.HPUnsignedNumToVar(.Ssn0, 0)
                            lEmp.Ssn = QSSHPNET.HPUnsignedNumToVar(.Ssn, 0)
                            lEmp.DiNo = QSSHPNET.HPStrToVBStr(.DiNo)
                            lEmp.InsComponent = QSSHPNET.HPUnsignedNumToVar(.InsComponent, 0)
                            lEmp.DateStart = QSSHPNET.COMPToVBDate(.DateStart)
                            lEmp.DateEnd = QSSHPNET.COMPToVBDate(.DateEnd)
                            lEmp.Institution = QSSHPNET.HPUnsignedNumToVar(.Institution, 0)
                            ' COMP3ToVar takes the same 5 digits and 2 decimals that AsString
                            ' passed to VarToCOMP3.
                            lEmp.InserviceHours = QSSHPNET.COMP3ToVar(.InserviceHours, 5, 2)
                            lEmp.Subject = QSSHPNET.HPStrToVBStr(.Subject)
                            lEmp.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
                            lEmp.AuditDate = QSSHPNET.COMPToVBDate(.AuditDate)
                            lEmp.AuditTime = QSSHPNET.COMPToVar(.AuditTime, 0)
                        End With

                End Select
                Return lEmp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function
#End Region
#Region "Binary"
        ''' <summary>
        ''' Each field is a fixed-length Char array, and with the default Ansi marshaling each Char
        ''' takes one byte. The record is therefore 2+1+9+2+8+4+4+6+4+4+4+4+4 = 56 bytes, laid out
        ''' in the order the fields are declared.
        ''' </summary>
        Private Structure HPStruct
            'Binary structure of HP72001 (3000 series) data format
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InsComponent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Institution As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceHours As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Subject As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
            Friend Function AsString() As String
                Try
                    Dim RecSize As Integer = Marshal.SizeOf(Me) 'get the record size
                    ' An upper bound of SizeOf - 1 gives an array of exactly RecSize bytes, 56 for
                    ' this layout.
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim MemPointer As System.IntPtr 'tool to manupilate memory pointer
                    MemPointer = Marshal.AllocHGlobal(RecSize) 'Allocate the record size of memory
                    ' The Finally frees the unmanaged block even if StructureToPtr or Copy throws.
                    Try
                        Marshal.StructureToPtr(Me, MemPointer, True)
                        Marshal.Copy(MemPointer, ByteArray, 0, RecSize)
                    Finally
                        Marshal.FreeHGlobal(MemPointer)
                    End Try
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As D_EMP_INSERVICE.HPStruct
                Try
                    ' A shorter str is padded with spaces to the record length (56 characters for
                    ' this layout), because PtrToStructure reads that many bytes from the ANSI copy
                    ' whatever its length.
                    Dim NewRec_size As Integer = Marshal.SizeOf(Me) 'get the record size
                    Dim MemPointer As System.IntPtr 'tool to manupilate memory pointer
                    MemPointer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NewRec_size))) 'Pointer to string
                    Dim NewRec_index As D_EMP_INSERVICE.HPStruct
                    NewRec_index = CType(Marshal.PtrToStructure(MemPointer, Me.GetType), D_EMP_INSERVICE.HPStruct)
                    ' The structure was already copied out by PtrToStructure, so the unmanaged
                    ' string copy can be released here.
                    Marshal.FreeHGlobal(MemPointer)
                    Return NewRec_index
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'Convert the MPE3000 binary array into a string
                Try
                    Dim RecSize As Integer = Marshal.SizeOf(sHPInt) 'get the record size
                    Dim rtnString As String
                    If byteArray Is Nothing Then
                        rtnString = New String(CChar(Space(1)), RecSize)
                        Return rtnString
                    Else
                        Dim sb As New System.Text.StringBuilder
                        ' Chr maps each byte to a single character, so AsString's 56-byte array
                        ' becomes a 56-character record.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Convert the Master record string into binary for write
                Try
                    ' Each character becomes two UTF-16 bytes, so a 56-character record gives 112
                    ' bytes, unlike the one-byte-per-character form that ByteArrayToString reads.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
        End Structure
        ''' <summary>
        ''' These Shared buffers serve every D_EMP_INSERVICE value: AsString fills them, FromString
        ''' replaces them, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct 'HP binary structure instance
        Private Shared sQDBIInt As New QDBIStruct 'QDBI binary structure instance
#End Region

#Region "ObjectToString/StringToObject Functions"
        ''' <summary>
        ''' The obj argument is not used; the string is always built from Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new D_EMP_INSERVICE from FromString, boxed as the interface type; Me's own
        ''' fields stay unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region
    End Structure
#End Region
End Class
