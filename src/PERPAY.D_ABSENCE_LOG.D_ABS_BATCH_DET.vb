' Defines a fixed-width text layout for an absence log record and converts between that layout and
' .NET strings through interop marshaling, alongside a batch detail record that exposes its values
' as typed public fields. AsString copies the structure into unmanaged memory and hands the bytes
' to ByteArrayToString, which turns each byte into one character; FromString goes the other way,
' reading the fixed layout back from an ANSI copy of a string. GetSize reports how long a record
' is for the format chosen by name. Every conversion failure first shows a modal message box and
' then throws an ApplicationException holding the original message and stack trace as text.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Public Structure D_ABSENCE_LOG

        ''' <summary>
        ''' Visual Basic gives a structure sequential, ANSI layout by default, so each Char array
        ''' marshals as exactly sizeconst single bytes in declaration order, for 260 bytes in all.
        ''' Offsets follow from the sizes: DiSsn is 0-2, Ssn 3-11, SeqNo 12-15, DateStart 38-45 and
        ''' Remark 200-259. Inserting, removing, reordering or resizing any field shifts every later
        ''' field in the record.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend SeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend TransFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend ArNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend HoursAbsent() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend UnitsDocked() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend UnitType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BorrowFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateEff() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DockedAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DockProduced() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DockPosted() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend LvGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend BaFlag_10() As Char
            ''' <summary>
            ''' The ten one-byte flags above fill offsets 74-83, so the audit id, date and time
            ''' fields run from 84 through 179.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AddAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend ChgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DocAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DchAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AddAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend ChgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DocAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DchAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AddAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend ChgAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DocAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DchAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend SourceId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Accrual() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend AcrCorrected() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Orphaned() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend OrphanMoved() As Char
            ''' <summary>
            ''' Category and CatEntry occupy offsets 186-193 and 194-199, which leaves the final 60
            ''' bytes for Remark.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend Category() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend CatEntry() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)>
            Friend Remark() As Char

            ''' <summary>
            ''' Returns the record as one character per marshaled byte, so a 260-byte layout yields
            ''' a 260-character string whose positions match the offsets above.
            ''' </summary>
            Friend Function AsString() As String
                Dim RetVar As String
                Try
                    'return the String representation of the Structure
                    Dim size As Integer
                    'Get the size of this structure
                    size = Marshal.SizeOf(Me)
                    'Create a byte array, to hold this structure.
                    Dim Data(Marshal.SizeOf(Me) - 1) As Byte
                    'Allocate a pointer, and copy the structure to the pointer
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' The bytes must be copied out before the Finally frees the unmanaged
                        ' block, because Data is the only copy that outlives it.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Data, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    RetVar = ByteArrayToString(Data)
                Catch ex As Exception
                    ' The caller receives only the text of the original error; the exception
                    ' itself is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RetVar
            End Function

            ''' <summary>
            ''' Builds and returns a new structure and leaves Me unchanged, using Me only for its
            ''' size and type. For example, "AB" is padded to 260 characters, so DiSsn becomes "AB "
            ''' and every other field is all spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim RetVar As QDBIStruct
                ' PtrToStructure reads a full 260-byte record from the ANSI copy of str, so a
                ' shorter str is first padded with spaces to that many characters. Characters
                ' outside the ANSI code page change during that conversion.
                Try
                    'Get the size of this structure
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ''Allocate a pointer, and copy the string to the pointer
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    'Convert the pointer to a structure
                    Dim [structure] As QDBIStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)

                    ''Free IntPtr
                    Marshal.FreeHGlobal(buffer)

                    'return it
                    RetVar = [structure]
                Catch ex As Exception
                    ' Any failure is reported in the same way as in AsString: a message box, then
                    ' an ApplicationException carrying the text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RetVar
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string is as long as the array.
            ''' When the array is Nothing, it returns spaces instead, as many as the marshaled size
            ''' of the shared sQDBIInt value.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim RetVar As String
                Try
                    Dim Size As Integer
                    ' The size is needed only for the Nothing branch below.
                    Size = Marshal.SizeOf([sQDBIInt])
                    If byteArray Is Nothing Then
                        RetVar = New String(CChar(Space(1)), Size)
                    Else
                        Dim NewTmp As String = ""
                        ' Each character is appended to a new string, so the work grows with the
                        ' square of the array length.
                        For Each B As Byte In byteArray
                            NewTmp = NewTmp & Chr(B).ToString
                        Next
                        RetVar = NewTmp
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RetVar
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two bytes per
            ''' character, so a 260-character string yields 520 bytes rather than the
            ''' one-byte-per-character form that AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim RetVar() As Byte
                Try
                    Dim encoding As New UnicodeEncoding
                    RetVar = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RetVar
            End Function

        End Structure

    End Structure

    Partial Public Structure D_ABS_BATCH_DET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "DataStructure"
        'These fields should be defined as Private with Public Properties to expose them.  Field names should adhere to Camel Case 
        '               convention with the first 3 characters designating the DataStructureClass.
        'It is recommended that only Primitive types be used in the DataStructure data fields:
        '               Char, String, Int32, Int64, Double, Boolean, Date, Timespan
        'DataStructureClass,     FieldList
        Public Tag As Object
        ''' <summary>
        ''' A structure's default value leaves Tag and ExtraData as Nothing, so they exist only
        ''' after the string constructor has run. Code that adds entries to ExtraData depends on
        ''' that.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' These fields are public and unvalidated; any value a caller assigns is kept as is.
        ''' </summary>
        Public DabDiNo As String
        Public DabBatch As String
        Public DabDiSsn As String
        Public DabSsn0 As Integer
        Public DabSsn As Integer
        Public DabSeqNo As String
        Public DabArNo As String
        ''' <summary>
        ''' DabHoursAbsent is a Double here, while the absence log layout stores its hours as eight
        ''' characters of text.
        ''' </summary>
        Public DabHoursAbsent As Double
        Public DabDateStart As Date
        Public DabDateEnd As Date
        Public DabCatEntry As String
        Public DabPosted As String
        Public DabRfuFlag2 As String
        Public DabAuditId As String
        Public DabAuditDate As Date
        Public DabAuditTime As Int32
        Public DabRemark As String
#End Region


#Region "InternalDataStructures"

        ''' <summary>
        ''' These shared values exist so that Marshal.SizeOf has an instance of each layout to
        ''' measure, and every D_ABS_BATCH_DET shares them. Nothing in this file changes them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region


#Region "Create"
        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the string argument exists only
        ''' to allow a constructor. The other fields start at their defaults; it creates Tag and
        ''' ExtraData.
        ''' </summary>
        Sub New(ByVal dummy As String)
            'This Sub New is only used to initialize the DataStructure
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte length of one record in the named format. "  qdbi " trims and
        ''' upper-cases to "QDBI" and selects sQDBIInt, while "QDBI2" or an empty name falls through
        ''' to sHPInt.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim RetVar As Integer
            ' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDBI
            ' layout. Any other value, Nothing included, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    RetVar = Marshal.SizeOf([sQDBIInt])
                Catch ex As Exception
                    ' The labels GetSizeQDBI and GetSizeMPE in these messages tell which branch
                    ' failed; the shared value used by each branch appears in its Marshal.SizeOf
                    ' call.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    RetVar = Marshal.SizeOf([sHPInt])
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' RetVar is reached only after one branch has assigned it, because each Catch
            ' rethrows.
            Return RetVar
        End Function
#End Region

    End Structure

End Class
