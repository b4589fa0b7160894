' Defines, inside PERPAY, a fixed-width record layout nested in M_CRED_MASTERS and the in-memory
' field set of M_DED_RATE. QDBIStruct converts between a flat record string and fixed-size
' character fields by marshaling through unmanaged memory. FromString parses a string into a new
' structure, and AsString flattens a structure back to one character per byte. M_DED_RATE holds
' its record fields as .NET types, has a constructor that allocates its reference fields, and has
' GetSize, which reports the byte width of either the QDBI or the HP layout from shared instances.
' Failures in these helpers are shown in a message box and then rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_CRED_MASTERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Marshaling layout of the QDBI record. Every field is a ByValArray of Char, and under the
        ''' default ANSI character set each Char marshals as one byte, so the record is
        ''' 2+8+30+8+2+2+2+8+8+8 = 78 bytes, laid out in declaration order. Reordering or resizing
        ''' any field shifts the offset of every later field in both AsString and FromString.
        ''' </summary>
        Private Structure QDBIStruct
            '*****************************************************************************************
            'CRM_TYPE                                                                           CHAR(02)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend CrmType() As Char
            '*****************************************************************************************
            'CRM_CODE                                                                           CHAR(08)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CrmCode() As Char
            '*****************************************************************************************
            'CRM_NAME                                                                           CHAR(30)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend CrmName() As Char
            '*****************************************************************************************
            'CRM_NAME_ABBR                                                                      CHAR(08)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CrmNameAbbr() As Char   'Constant STR_CRM_NAME_ABBR_SIZE = 8
            '*****************************************************************************************
            'CRM_AUTO_LOAD_FLAG                                                                 CHAR(02)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend CrmAutoLoadFlag() As Char
            '*****************************************************************************************
            'CRM_LOCK_NAME_FLAG                                                                 CHAR(02)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend CrmLockNameFlag() As Char
            '*****************************************************************************************
            'CRM_RFU_FLAG                                                                       CHAR(02)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend CrmRfuFlag() As Char
            '*****************************************************************************************
            'CRM_AUDIT_ID                                                                       CHAR(08)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CrmAuditId() As Char   'Constant STR_CRM_AUDIT_ID_SIZE = 8
            '*****************************************************************************************
            'CRM_AUDIT_DATE                                                                     CHAR(08)
            '*****************************************************************************************
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CrmAuditDate() As Char   'CRM-AUDIT-YR,CCYY, CRM-AUDIT-MO,DD  ' Constant STR_CRM_AUDIT_DATE_SIZE = 8
            ''' <summary>
            ''' Audit time is the final field, so its eight characters are the last eight of the
            ''' string AsString returns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CrmAuditTime() As Char   'CRM-AUDIT-HR,MN, CRM-AUDIT-SC,HD  ' Constant STR_CRM_AUDIT_TIME_SIZE = 8

            ''' <summary>
            ''' Flattens the structure to its fixed-width record text. The fields are marshaled into
            ''' a temporary unmanaged block and copied out as raw bytes, and each byte becomes one
            ''' character, so the result is as long as Marshal.SizeOf reports (78 for this layout).
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ByteArraySizeMin1 As Integer
                    Dim nLength As Integer
                    Dim byteArray() As Byte
                    Dim pStr As IntPtr

                    ' SizeOf measures the marshaled layout of the type, not the current contents
                    ' of the arrays, so nLength is always the record width.
                    nLength = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB ReDim takes an upper bound rather than a count, so the buffer is declared
                    ' with bound nLength - 1 to hold exactly nLength bytes.
                    ByteArraySizeMin1 = Runtime.InteropServices.Marshal.SizeOf(Me) - 1
                    ReDim byteArray(ByteArraySizeMin1)
                    pStr = Runtime.InteropServices.Marshal.AllocHGlobal(nLength)
                    Try
                        ' Writes each field into its fixed slot of the block, in declared order.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pStr, True)
                        Runtime.InteropServices.Marshal.Copy(pStr, byteArray, 0, nLength)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy fails.
                        Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and only then is the error
                    ' rethrown as an ApplicationException carrying the original message and stack
                    ' trace. The other helpers and GetSize follow the same pattern.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new structure from the string; the instance it is called on
            ''' is not changed, so callers must use the return value. A shorter string is first
            ''' padded with spaces to the full record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim nLength As Integer
                    nLength = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing string is passed on unpadded: StringToHGlobalAnsi then returns a
                    ' zero pointer and PtrToStructure returns Nothing, so the result is a default
                    ' structure whose arrays are Nothing. A string longer than the record is not
                    ' cut, but only its first nLength bytes are read. For example, "AB" becomes
                    ' "AB" plus 76 spaces, giving CrmType "AB" and blank later fields.
                    Dim pStr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nLength)))
                    Dim item As Object = Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType)
                    Dim s As QDBIStruct = If(item Is Nothing, New QDBIStruct, CType(item, QDBIStruct))
                    ' Freed only after PtrToStructure has copied the bytes into managed arrays, so
                    ' the returned structure does not depend on the block.
                    Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    FromString = s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string one character per byte. Chr maps each byte through the current
            ''' ANSI code page, so bytes below 128 come back as the same ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim nLength As Integer
                    ' The width is taken from the marshaled layout of the shared sQDBIInt, not
                    ' from the array, and is used only for the Nothing case.
                    nLength = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With Option Strict Off, the one-character string from Space(1) is
                        ' implicitly converted to the Char this String constructor needs, so a
                        ' Nothing array yields a blank record of nLength spaces rather than an
                        ' empty string.
                        ByteArrayToString = New String(Space(1), nLength)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so a
                    ' 78-character record yields 156 bytes, unlike the one byte per character that
                    ' AsString works with.
                    Dim enc As New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>" & "M_CRED_MASTERS" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_DED_RATE
        Implements IMasterfileRetriever

        Public Tag As Object   ' This field used for linking workData/information to master info
        ' ExtraData is present in every master file struct. It is General-purpose, client data storage.  It allows custom fields to be added to master files by end users
        Public ExtraData As Dictionary(Of String, Object)
        ' IsDirty should be checked to see if an update is needed.
        Public IsDirty As Boolean
        'M_DED_RATE                RECORD CONTAINS 155 CHARACTERS.
        'MDR-DI-NO                 CHAR(03)
        Public MdrDiNo As String                     'Constant STR_MDR_DI_NO_SIZE = 3
        'MDR-VD-NO                 CHAR(03)
        Public MdrVdNo As String                     'Constant STR_MDR_VD_NO_SIZE = 3
        'MDR-CODE                  CHAR(08)
        Public MdrCode As String                     'Constant STR_MDR_CODE_SIZE = 8
        'MDR-TOTAL-AMOUNT          S9(7)V99       COMP-3.
        Public MdrTotalAmount As Double
        'MDR-EMPR-AMOUNT           S9(7)V99       COMP-3.
        Public MdrEmprAmount As Double   ' Borrowed from EntityRelationshops inter design.  To RECLASS contributions.
        'MDR-PRORATE-FLAG          CHAR(01)
        Public MdrProrateFlag As String              'Constant STR_MDR_PRORATE_FLAG_SIZE = 1
        'MDR-EMPX-FLAG             CHAR(01)
        Public MdrEmpxFlag As String   ' Borrowed from EntityRelationships inter design.  To EMPX for formats.
        'MDR-BILLING-BASIS         CHAR(02)
        Public MdrBillingBasis As String             'Constant STR_MDR_BILLING_BASIS_SIZE = 2

        'MDR-BY-FTE                GROUP
        ' added to assist in proration of contributions among MULTIPLE funds feeding a STATUS
        <ArraySize(4), VBFixedArray(4)> Public MdrFteLo() As Double       'MDR-FTE-LO               3 S9V99        COMP-3 OCCURS 04 TIMES.
        <ArraySize(4), VBFixedArray(4)> Public MdrFteHi() As Double       'MDR-FTE-HI               3 S9V99        COMP-3 OCCURS 04 TIMES.
        <ArraySize(4), VBFixedArray(4)> Public MdrFte() As Double         'MDR-FTE                  3 S9(03)V99    COMP-3 OCCURS 04 TIMES.
        ''' <summary>
        ''' Being strings, the MdrUseActual slots start as Nothing until they are assigned.
        ''' </summary>
        <ArraySize(4), VBFixedArray(4)> Public MdrUseActual() As String   'MDR-USE-ACTUAL           3  X(01)       COMP-3 OCCURS 04 TIMES.
        '                                         'MDR-AUDIT-ID              CHAR(08)
        '                                         'MDR-AUDIT-DATE            CHAR(08)
        Public MdrAuditId As String                  'Constant STR_MDR_AUDIT_ID_SIZE = 8
        ''' <summary>
        ''' Stored as a Date, so the CCYYMMDD text of the record is held as a parsed value rather
        ''' than as characters.
        ''' </summary>
        Public MdrAuditDate As Date                  'MDR-AUDIT-YRMODA.
        '                                              'MDR-AUDIT-JULDATE REDEFINES: MDR-AUDIT-YRJUL
        '                                              'MDR-AUDIT-YRMODA REDEFINES: MDR-AUDIT-YRMONDA
        Public MdrAuditTime As Integer           'HR,MN,SC,TH  ' Constant STR_MDR_AUDIT_TIME_SIZE = 8
        '******************************************************************************************
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Shared instance used only so Marshal.SizeOf can measure the QDBI layout. Its field
        ''' values are never set here and do not affect the size.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        '*****************************************************************************************
        ' Default struct constructor to override built-in constructor
        ' Allows new struct fields to be initialized (i.e. Tag)
        '*****************************************************************************************
        Public Sub New(ByVal dummy As String)
            ' Structures cannot declare a parameterless Sub New, so the dummy argument only
            ' selects this constructor and its value is ignored. A structure created without it
            ' leaves Tag, ExtraData and the four arrays as Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 4 gives each array five slots, indexes 0 to 4, matching the
            ' VBFixedArray(4) bound.
            ReDim MdrFteLo(4)
            ReDim MdrFteHi(4)
            ReDim MdrFte(4)
            ReDim MdrUseActual(4)
        End Sub

        ''' <summary>
        ''' Return the expected size of the given data format file in bytes
        ''' </summary>
        ''' <param name="DataFormatString">String with format for record</param>
        ''' <returns>Size in bytes</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout.
            ' Any other value, including Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The width is that of the layout typed by the shared sQDBIInt, measured from its
                ' type, so no record needs to be loaded first.
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>" & "M_DED_RATE" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>" & "M_DED_RATE" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP width comes from the shared sHPInt instance, whose size is fixed by
                    ' the HPStruct layout.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>" & "M_DED_RATE" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>" & "M_DED_RATE" & ".  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
