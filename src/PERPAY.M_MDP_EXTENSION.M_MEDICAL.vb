#Region "Imports statements"

Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

#End Region

Partial Public Class PERPAY

#Region "Datastructure for M_MDP_EXTENSION"

Partial Public Structure M_MDP_EXTENSION
Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Datastructures"

#Region "Member variables and properties"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Declarations
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''

#End Region 'Member variables and properties

#End Region 'Datastructures

#Region "Functions: AsString/FromString"
    ''' <summary>
    ''' Record layout of the deposit extension. The declared widths add up to 2+2+6+50+4+96+4+4+4 =
    ''' 172 characters. In declaration order they sit at positions 1-2, 3-4, 5-10, 11-60, 61-64,
    ''' 65-160, 161-164, 165-168 and 169-172, so reordering or resizing any field moves every later
    ''' field in the stored string.
    ''' </summary>
    Private Structure HPStruct

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DpxRefDi() As Char       'Deposit reference button. 2 byte string. System global?, checksum?, validation?
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DpxRefYear() As Char     'Deposit reference year. 2 byte string. Applies if dist = 01
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend DpxCode() As Char        'Deposit reference code. 6 byte string. Postilion account type id?
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DpxComment() As Char    'Verbage to accompany a deposit reference.
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DpxAbtLoc() As Char      'Within about code table terms, this is the location code.
        ''' <summary>
        ''' Holds its 96 positions so the audit fields stay at 161-172. Shrinking it shifts them and
        ''' changes the record length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=96)> Friend DpxRfu() As Char        'Reserved_For_Future_Use (RFU)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DpxAuditId() As Char     'Audit field - "CIBS".
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DpxAuditDate() As Char   'Audit field - Julian date.
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DpxAuditTime() As Char   'Audit field - 2400 militime.
        Friend Function AsString() As String
            Try
                ' Create a copy of your structure.
                Dim structSize = Marshal.SizeOf(Me)
                ' Sized from the same SizeOf as the allocation, so Marshal.Copy fills the array
                ' exactly with no leftover bytes.
                Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                ' Allocate a Global memory of the size of your structure.
                Dim pByteArrayOfStructMemory = Marshal.AllocHGlobal(structSize)

                ' Convert your structure to a byteArray and place into Global memory - specified by pByteArrayOfStructMemory.
                ' Pointer can be passed by value
                Try
                    Marshal.StructureToPtr(Of HPStruct)(Me, pByteArrayOfStructMemory, True)

                    'Copy memory from structure to newly created byte Array.
                    'pByteArrayOfStructMemory should not be Null at this point
                    Marshal.Copy(pByteArrayOfStructMemory, byteArray, 0, structSize)

                    'This step is very important. It releases the unmanaged memory space we allocated to the pointer
                Finally
                    Marshal.FreeHGlobal(pByteArrayOfStructMemory)
                End Try

                ' ByteArrayToString gives one character per byte, so the returned string is
                ' exactly as long as the marshalled structure.
                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                ' The message box waits until someone dismisses it, so this path needs an
                ' interactive session. The original exception survives only as text in the new
                ' message, not as InnerException.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Dim structSize = Marshal.SizeOf(Me)

                ' Convert your structure to an unmanaged byte Array
                Dim pDataInUnmanagedMemory As IntPtr
                ' The string is converted to the system ANSI code page and a terminating null is
                ' added. Each character becomes one byte in this buffer.
                pDataInUnmanagedMemory = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

                Dim temp As HPStruct

                ' PtrToStructure reads the full marshalled size of the layout from the buffer. A
                ' shorter string was therefore padded with spaces to one complete record.
                Dim outTmp = Marshal.PtrToStructure(pDataInUnmanagedMemory, Me.GetType)
                ' A Nothing result falls back to a default structure whose arrays are all Nothing.
                temp = If(outTmp IsNot Nothing, DirectCast(outTmp, HPStruct), New HPStruct)


                'This step is very important. It releases the unmanaged memory space we allocated to the pointer
                Marshal.FreeHGlobal(pDataInUnmanagedMemory)

                FromString = temp
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Maps each byte to one character, so record length and string length stay equal.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            '------------------------------------------------------------
            ' DESCRIPTION: FROM MPE BYTE ARRAY TO STRING
            '------------------------------------------------------------
            Try
                Dim iStringSize As Integer = Marshal.SizeOf(sHPInt)
                ' A missing array produces a string of spaces whose length is the marshalled size
                ' of sHPInt, standing in for a blank record.
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(Chr(32), iStringSize)
                    Exit Function

                End If
                Dim oStrBuilder As New StringBuilder

                Dim chByte As Byte
                For Each chByte In byteArray
                    ' Chr maps 0-127 straight to ASCII. Values from 128 to 255 depend on the code
                    ' page of the current thread.
                    oStrBuilder.Append(Chr(chByte))
                Next
                ByteArrayToString = oStrBuilder.ToString
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' UnicodeEncoding writes two bytes per character, so a 172-character string gives 344
        ''' bytes. This does not give back the one-byte-per-character form that ByteArrayToString
        ''' reads.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            '------------------------------------------------------------
            ' DESCRIPTION: STRING TO A BYTE ARRAY
            '------------------------------------------------------------
            Try
                StringToByteArray = New UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

    Private Structure QDBIStruct

        Private Dummy As String '  filler.
        Friend Function AsString() As String
            Try
                ' Create a copy of your structure.
                Dim structSize = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                ' Allocate a Global memory of the size of your structure.
                Dim pByteArrayOfStructMemory = Marshal.AllocHGlobal(structSize)

                ' Convert your structure to a byteArray and place into Global memory - specified by pByteArrayOfStructMemory.
                ' Pointer can be passed by value
                Try
                    Marshal.StructureToPtr(Of QDBIStruct)(Me, pByteArrayOfStructMemory, True)

                    'Copy memory from structure to newly created byte Array.
                    'pByteArrayOfStructMemory should not be Null at this point
                    Marshal.Copy(pByteArrayOfStructMemory, byteArray, 0, structSize)

                    'This step is very important. It releases the unmanaged memory space we allocated to the pointer
                Finally
                    Marshal.FreeHGlobal(pByteArrayOfStructMemory)
                End Try

                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Dim structSize = Marshal.SizeOf(Me)

                ' Convert your structure to an unmanaged byte Array
                Dim pDataInUnmanagedMemory As IntPtr
                pDataInUnmanagedMemory = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

                Dim temp As QDBIStruct

                Dim outTmp = Marshal.PtrToStructure(pDataInUnmanagedMemory, Me.GetType)
                temp = If(outTmp IsNot Nothing, DirectCast(outTmp, QDBIStruct), New QDBIStruct)


                'This step is very important. It releases the unmanaged memory space we allocated to the pointer
                Marshal.FreeHGlobal(pDataInUnmanagedMemory)

                FromString = temp
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            '------------------------------------------------------------
            ' DESCRIPTION: FROM MPE BYTE ARRAY TO STRING
            '------------------------------------------------------------
            Try
                Dim iStringSize As Integer = Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(Chr(32), iStringSize)
                    Exit Function

                End If
                Dim oStrBuilder As New StringBuilder

                Dim chByte As Byte
                For Each chByte In byteArray
                    oStrBuilder.Append(Chr(chByte))
                Next
                ByteArrayToString = oStrBuilder.ToString
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            '------------------------------------------------------------
            ' DESCRIPTION: STRING TO A BYTE ARRAY
            '------------------------------------------------------------
            Try
                StringToByteArray = New UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

#End Region 'Functions: MPE - AsString/FromString.

#Region "Interfaces: ObjectToString/StringToObject"
    ''' <summary>
    ''' The obj argument is not used. The instance the method is called on is the one converted.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return AsString(DataFormatString)
    End Function
    ''' <summary>
    ''' Returns the result of FromString as the interface type.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return FromString(str, DataFormatString)
    End Function
#End Region

End Structure 'M_MDP_EXTENSION
#End Region

#Region "Datastructure for Medical Provider"


Partial Public Structure M_MEDICAL
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Datastructures"

#Region "Member variables and properties"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Declarations
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Tag As Object 'A place to temporarily save flags or counters.  Most often used to move an index value in to a Key Value pair or to save table key values.
    ''' <summary>
    ''' Structures get no field initialisers. ExtraData and Tag are only created by the constructor
    ''' below and stay Nothing in a default M_MEDICAL.
    ''' </summary>
    Public ExtraData As Dictionary(Of String, Object)   'a dictionary object that transports extra properties
    Public IsDirty As Boolean   'A flag to check wether the PA_MEDICAL is updated and must be saved back to disk

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Dist           As String    'Redef_Key:Mdc_Dist:Mdc_Key:M_A_Dist:
    Public Code           As String    'Redef_Key:Mdc_Key:
    Public Name           As String    'Mdc_Name
    Public NameAbbr       As String    'Mdc_Name_Abbr
    Public AuditId        As String    'Audit-ID
    Public AuditDate      As Date      'Audit-date
    Public AuditTime      As Integer   'Audit-Time

#End Region 'Member variables and properties

#End Region 'Datastructures

#Region "Datastructures: Constructors and Destructors"

    ''' <summary>
    ''' The dummy argument is ignored. A Visual Basic structure cannot declare a parameterless Sub
    ''' New, so the argument only gives the initialising constructor a signature.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
    End Sub

#End Region 'Datastructures: Constructors and Destructors

#Region "Functions: GetSize, AsString/FromString"

    '' Shared variable to read directly from file.
    ''   if the record layouts changes then reading the current contents into memory will break accross the program when
    ''   retrieving data directly from the file.
    Private Shared sHPInt As New HPStruct
    ''' <summary>
    ''' Every M_MEDICAL instance shares this single buffer and sHPInt. Each AsString or FromString
    ''' call overwrites what the previous call left in them.
    ''' </summary>
    Private Shared sQDBIInt As New QDBIStruct

    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        ' The format is trimmed and upper-cased here before the compare, as in AsString and
        ' FromString. So "qdbi" or " QDBI" returns the QDBI size here and selects the QDBI
        ' layout there.
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                GetSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try
                GetSize = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If
    End Function
    Partial Private Structure HPStruct

        ''' <summary>
        ''' Declaration order fixes record positions: Dist 1-2, Code 3-6, Name 7-36, NameAbbr 37-44,
        ''' AuditId 45-48, AuditDate 49-52, AuditTime 53-56. The declared widths total 56
        ''' characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char           'MDC-DIST
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Code() As Char           'MDC-KEY
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char          'MDC-NAME
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char       'MDC-NAME-ABBR
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char        'Audit-ID
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char      'Audit-date
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char      'Audit-Time

        Friend Function AsString() As String
            Try
                ' Create a copy of your structure.
                Dim structSize = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                ' Allocate a Global memory of the size of your structure.
                Dim pByteArrayOfStructMemory = Marshal.AllocHGlobal(structSize)

                ' Convert your structure to a byteArray and place into Global memory - specified by pByteArrayOfStructMemory.
                'Pointer can be passed by value
                Try
                    Marshal.StructureToPtr(Of HPStruct)(Me, pByteArrayOfStructMemory, True)

                    'Copy memory from structure to newly created byte Array.
                    'pByteArrayOfStructMemory should not be Null at this point
                    Marshal.Copy(pByteArrayOfStructMemory, byteArray, 0, structSize)

                    'This step is very important. It releases the unmanaged memory space we allocated to the pointer
                Finally
                    Marshal.FreeHGlobal(pByteArrayOfStructMemory)
                End Try

                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

    ''' <summary>
    ''' Any format other than QDBI after trimming and upper-casing falls through to the HP layout.
    ''' This includes an empty string or Nothing.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

        Select Case Trim(UCase(DataFormatString))
            Case "QDBI"
                'This is the traditional TELTANOR code to build record string when driving disk io in Basic.
                Try
                    ' The fields are written into the shared sQDBIInt and then serialised from it.
                    ' The result is only correct while no other call refills that buffer in
                    ' between.
                    With sQDBIInt
                        ' A Nothing field is written as spaces of the field width, so the record
                        ' keeps its fixed length.
                        If (Dist) Is Nothing = False Then
                            ' Dist takes 3 positions in this layout against 2 in the HP layout.
                            ' FromString deflates it back to 2.
                            .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                        Else
                            .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If (Code) Is Nothing = False Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If (Name) Is Nothing = False Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If (NameAbbr) Is Nothing = False Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If (AuditId) Is Nothing = False Then
                            ' AuditId is given 8 positions in this layout but only 4 in the HP
                            ' layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditDate and AuditTime are value types and have no Nothing branch. An
                        ' unset AuditDate is 01/01/0001 and an unset AuditTime is 0, and both are
                        ' converted as they are.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        AsString = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Case Else
                Try
                    With sHPInt
                        ' PadRight only adds spaces and never cuts. A value longer than the field
                        ' width reaches VBStrToHPStr at its full length.
                        If (Dist) Is Nothing = False Then
                            .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (Code) Is Nothing = False Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If (Name) Is Nothing = False Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If (NameAbbr) Is Nothing = False Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If (AuditId) Is Nothing = False Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' As in the QDBI branch, an unset AuditDate is 01/01/0001 and is converted
                        ' as such.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                        AsString = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

        End Select
    End Function

    ''' <summary>
    ''' Builds and returns a new M_MEDICAL from the record string. The instance the method is called
    ''' on is left unchanged.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_MEDICAL

        Try
            ' The initialising constructor is used so the result always has Tag and ExtraData
            ' created. IsDirty starts False.
            Dim m As New M_MEDICAL(Nothing)

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Parsing replaces the content of the shared sQDBIInt, so any record
                    ' previously built there is lost.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' The 3-position QDBI district is deflated to 2 characters. This gives
                        ' Dist the same width as one read from the HP layout.
                        m.Dist = QSSHPNET.DeflateString(CStr(.Dist), 2, "0", True)
                        m.Code = QSSHPNET.HPStrToVBStr(CStr(.Code))
                        m.Name = QSSHPNET.HPStrToVBStr(CStr(.Name))
                        m.NameAbbr = QSSHPNET.HPStrToVBStr(CStr(.NameAbbr))
                        m.AuditId = QSSHPNET.HPStrToVBStr(CStr(.AuditId))
                        m.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(.AuditDate))
                        m.AuditTime = QSSHPNET.HPUnsignedNumToVar(CStr(.AuditTime), 0)

                    End With

                Case Else
                    ' Parsing replaces the content of the shared sHPInt, so any record previously
                    ' built there is lost.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        m.Dist = QSSHPNET.HPStrToVBStr(CStr(.Dist))
                        m.Code = QSSHPNET.HPStrToVBStr(CStr(.Code))
                        m.Name = QSSHPNET.HPStrToVBStr(CStr(.Name))
                        m.NameAbbr = QSSHPNET.HPStrToVBStr(CStr(.NameAbbr))
                        m.AuditId = QSSHPNET.HPStrToVBStr(CStr(.AuditId))
                        m.AuditDate = QSSHPNET.COMPToVBDate(CStr(.AuditDate))
                        m.AuditTime = QSSHPNET.COMPToVar(CStr(.AuditTime), 0)
                    End With

            End Select
            FromString = m

        Catch ex As Exception
            ' This message box waits for someone to dismiss it. The rethrown exception holds the
            ' original error only as text.
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_MEDICAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

    End Function

#End Region 'Functions AsString/FromString

#Region "Interfaces: ObjectToString/StringToObject"
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return AsString(DataFormatString)
    End Function
    ''' <summary>
    ''' The returned object is a new M_MEDICAL, not this instance.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return FromString(str, DataFormatString)
    End Function
#End Region
End Structure

#End Region 'Datastructure for Medical Provider


End Class
