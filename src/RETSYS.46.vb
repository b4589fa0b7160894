' Fixed-width record images for the RETSYS master files are built and measured here.
' M_PERS_SC_TYPE holds two private marshaling layouts, HPStruct and QDBIStruct, with the same
' fields in the same order, except that the three audit fields take 4 characters in HPStruct and 8
' in QDBIStruct. AsString turns a layout into a string: it marshals the structure into unmanaged
' memory, copies the bytes out and maps each byte to one character. FromString reverses this by
' writing the string back as ANSI bytes and marshaling them into a new instance. M_RCA_DISTRICT
' holds a district record as public fields and reports the byte size of either layout through
' GetSize, which measures shared instances of the two layouts. Failures in these routines are
' shown in a message box and then rethrown as an ApplicationException.
Imports TELTANOR.Utilities
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class RETSYS

#Region "Master Files"
    Partial Public Structure M_PERS_SC_TYPE
        Implements IMasterfileRetriever


#Region "Data Structures"
        ''' <summary>
        ''' QSSNET.UpgradedItems.FileStructures.CreateFileStructures version 1.1.18276.41552
        ''' QSSNET.UpgradedItems.FileStructures.FileStructGen version 1.1.18276.41603
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
        Private Structure HPStruct
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctType As Char()
            ''' <summary>
            ''' 2 Char 60
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend PsctDesc As Char()
            ''' <summary>
            ''' 2 Char 16
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend PsctAbbr As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctCategory As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctTypeActual As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctUseFlag As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag02 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag03 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag04 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag05 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag06 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag07 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag08 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag09 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag10 As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctAuditId As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctAuditDate As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctAuditTime As Char()

            ''' <summary>
            ''' Returns structure as a text string
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' With Pack 1 and ANSI characters, each Char element takes one byte and no
                    ' padding is added, so the size is the sum of the SizeConst values:
                    ' 4+60+16+4+4, then ten one-character flags, then three 4-character audit
                    ' fields, giving 110 bytes.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byarr As Byte() = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    ' One unmanaged block of exactly the layout size is reserved, and the Finally
                    ' below releases it even when marshaling or copying throws.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)


                    Try
                        ' Fields are written in declaration order, each at its fixed width, so the
                        ' byte image lines up field for field with the record layout.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byarr, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result has one character per byte, so its length equals the layout size
                    ' (110 for this layout), which is the length FromString pads to when reading
                    ' it back.
                    Return (ByteArrayToString(byarr))

                Catch sex As Exception
                    ' The user sees a dialog first, and then the caller gets an
                    ' ApplicationException that carries the original message and stack trace only
                    ' as text, with no inner exception attached.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Reverses asString and converts a string into the Structure
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string should hold one character per layout byte, as AsString produces;
                    ' a shorter one is first padded with spaces, because PtrToStructure below
                    ' reads the full layout size from this buffer. StringToHGlobalAnsi encodes
                    ' with the system ANSI code page, so each character must map back to the byte
                    ' it came from.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    ' PtrToStructure reads exactly iSize bytes in declaration order and builds a
                    ' new managed Char array for each field. Characters past position iSize in a
                    ' longer input reach the buffer but are never read, because PadRight only
                    ' lengthens a string and never cuts it.
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())

                    ' When PtrToStructure returns Nothing, as it can for the zero pointer that a
                    ' Nothing string produces, a default structure is returned whose Char arrays
                    ' are all Nothing.
                    Dim result As HPStruct = If(obj Is Nothing, New HPStruct(), DirectCast(obj, HPStruct))

                    ' The buffer is freed only after PtrToStructure has finished, because the
                    ' result's arrays are managed copies and no longer depend on it.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return result

                Catch sex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Private routine used by AsString
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' k is the marshaled size of sHPInt and is used only to size the all-space
                    ' string returned for a Nothing array, so even that case yields a string as
                    ' long as a record.
                    Dim k As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), k)
                    End If
                    Dim sReturn As String = ""
                    ' Each byte becomes one character through Chr, which maps values above 127
                    ' through the system ANSI code page, the same code page FromString uses to
                    ' turn characters back into bytes.
                    For Each c As Byte In byteArray
                        sReturn += Chr(c).ToString
                    Next
                    Return sReturn

                Catch sex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Private routine used by FromString
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with no arguments produces UTF-16 little-endian bytes, two
                    ' per character, and GetBytes adds no byte-order mark. A 110-character record
                    ' string therefore gives 220 bytes, unlike the one-byte-per-character image
                    ' that AsString and FromString use.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch sex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The field sequence matches HPStruct. Only PsctAuditId, PsctAuditDate and PsctAuditTime
        ''' differ, at 8 characters each instead of 4, so its SizeConst values add up to 12 more
        ''' than HPStruct's.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctType As Char()
            ''' <summary>
            ''' 2 Char 60
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend PsctDesc As Char()
            ''' <summary>
            ''' 2 Char 16
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend PsctAbbr As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctCategory As Char()
            ''' <summary>
            ''' 2 Char 4
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PsctTypeActual As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctUseFlag As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag02 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag03 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag04 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag05 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag06 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag07 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag08 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag09 As Char()
            ''' <summary>
            ''' 2 Char 1
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PsctMiscFlag10 As Char()
            ''' <summary>
            ''' 2 Char 8
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PsctAuditId As Char()
            ''' <summary>
            ''' 2 Char 8
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PsctAuditDate As Char()
            ''' <summary>
            ''' 2 Char 8
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PsctAuditTime As Char()

            ''' <summary>
            ''' Returns structure as a text string
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' The steps are the same as in HPStruct.AsString, but the size comes from this
                    ' layout's own field widths, so the string is longer by the extra audit
                    ' widths.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byarr As Byte() = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)


                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byarr, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(byarr))

                Catch sex As Exception
                    ' The message text names M_PERS_SC_TYPE just as HPStruct's does, so the text
                    ' alone does not tell which of the two layouts failed.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Reverses asString and converts a string into the Structure
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The padding target is this layout's size, so an HP-length string passed here
                    ' gets spaces added to fill the wider audit fields.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())

                    ' As in HPStruct, a Nothing result from PtrToStructure falls back to a default
                    ' QDBIStruct whose Char arrays are Nothing.
                    Dim result As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), DirectCast(obj, QDBIStruct))

                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return result

                Catch sex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Private routine used by AsString
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The blank result is sized from sQDBIInt, so a Nothing array here yields a
                    ' string of the QDBI record length.
                    Dim k As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), k)
                    End If
                    Dim sReturn As String = ""
                    For Each c As Byte In byteArray
                        ' The byte-to-character mapping is the same as in HPStruct, so the string
                        ' length equals this layout's byte size.
                        sReturn += Chr(c).ToString
                    Next
                    Return sReturn

                Catch sex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Private routine used by FromString
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This also uses two UTF-16 bytes per character, so the byte count is twice
                    ' the string length, not the layout size.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch sex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try

            End Function

        End Structure

#End Region


    End Structure


    Partial Public Structure M_RCA_DISTRICT
        Implements IMasterfileRetriever

#Region "Public Variables for Persistent Storage"
        ''' <summary>
        ''' Tag and ExtraData are created only by the string constructor. A structure made with the
        ''' default New, or left as a default value, has them as Nothing, and MrdControlRs too.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public MrdDiNo As String

        Public MrdStrsUnitCode As String

        Public MrdPersUnitCode As String

        Public MrdPersOfficeCode As String

        Public MrdPersCoverageCode As String

        Public MrdStrsOvertimeFlag As String

        Public MrdWscMo As String

        Public MrdWscDa As String

        Public MrdWscHr As String

        Public MrdPersOption As String

        Public MrdStrsOption As String

        Public MrdPersBoPercent As Object

        Public MrdStrsBoPercent As Object

        ''' <summary>
        ''' ArraySize and the New String(9) in the constructor both use 9. In Visual Basic that
        ''' upper bound gives ten elements, indexes 0 to 9.
        ''' </summary>
        <ArraySize(9)> _
        Public MrdControlRs() As String

        Public MrdStrsAc58Pc As String

        Public MrdStrsRepCcClass As String

        Public MrdPersDivisionId As String

        Public MrdRfu As String

        Public MrdAuditId As String

        Public MrdAuditDate As Date

        Public MrdAuditTime As Integer

        ''' <summary>
        ''' There is one shared instance per layout, and neither is filled with data; GetSize only
        ''' needs them to measure the marshaled size of each layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

#Region "SupportCode"
        ''' <summary>
        ''' Create a member of dummy data type to avoid namespace conflict
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Structures cannot declare a parameterless Sub New, so the string argument exists
            ' only to allow a constructor, and its value is ignored.
            Tag = New Object
            ' The dictionary starts empty, so lookups on a fresh record find no keys rather than
            ' failing on Nothing.
            ExtraData = New Dictionary(Of String, Object)
            ' The ten elements start as Nothing, not as empty strings.
            MrdControlRs = New String(9) {}
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte size of one record for a storage format. The name is
        ''' trimmed and upper-cased, and then only "QDBI" selects the QDBI layout; any other
        ''' value, including Nothing or an empty string, gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Used by PQBMemMap.  Don't mess with this!
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the layout, not the field contents, so every call for the
                    ' same format returns the same value.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch sex As Exception
                    ' The error text names GetSizeQDBI, which tells this branch apart from the HP
                    ' branch in an error report.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try
            Else
                Try
                    ' This branch is reached for "HP" and for any other text. For example, " qdbi
                    ' " becomes "QDBI" and takes the branch above, while "QDB" comes here.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch sex As Exception
                    ' The dialog comes before the rethrow, so a caller that catches the
                    ' ApplicationException has already interrupted the user once.
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + sex.Message.ToString() + "<stacktrace>" + sex.StackTrace.ToString())

                End Try
            End If

        End Function
#End Region

#Region "Data Structures"

#End Region

    End Structure

#End Region


End Class
