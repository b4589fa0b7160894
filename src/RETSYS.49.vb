' Two partial structures of RETSYS. M_RCA_DISTRICT's nested QDBIStruct converts between strings,
' byte arrays and its fixed-size marshaled layout. M_RCA_DI_GROUP holds one group record's fields
' and reports the marshaled size of one of two shared layout instances. Conversion to the
' structure goes through unmanaged memory: the string is padded to the marshaled size, copied as
' ANSI bytes and read back as a structure. Every helper shows a message box and then rethrows as
' an ApplicationException whose text carries the original message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class RETSYS


#Region "M_RCA_DISTRICT"


    Partial Public Structure M_RCA_DISTRICT
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            Friend Function FromString(ByVal str As String) As M_RCA_DISTRICT.QDBIStruct
                Try

                    ' The string is padded with spaces to the marshaled size so the unmanaged
                    ' buffer holds at least as many bytes as PtrToStructure reads. For example,
                    ' with a size of 40, "ABC" becomes "ABC" plus 37 spaces. Longer strings are
                    ' passed whole and not cut.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim strPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType())
                    Dim value As M_RCA_DISTRICT.QDBIStruct = CType(obj, M_RCA_DISTRICT.QDBIStruct)
                    ' The buffer comes from StringToHGlobalAnsi, so it must be released with
                    ' FreeHGlobal once the structure has been copied out of it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    Return value

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' For a Nothing array this returns a string of spaces whose length is the marshaled
            ''' size of sQDBIInt. Otherwise each byte becomes one character through Chr, so the
            ''' length equals the array length: {65, 66} gives "AB".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim liSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), liSize)
                    End If
                    Dim lsString As String = ""
                    For Each lbyt As Byte In byteArray
                        lsString += Chr(lbyt).ToString
                    Next
                    Return lsString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character, so "AB"
            ''' gives {65, 0, 66, 0}. This does not reverse ByteArrayToString, which reads one byte
            ''' per character. A Nothing input makes GetBytes throw, and that exception is wrapped
            ''' as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim buf() As Byte
                    Dim ue As New System.Text.UnicodeEncoding
                    buf = ue.GetBytes(str)
                    Return buf
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


    End Structure

#End Region

#Region "M_RCA_DI_GROUP"


    Partial Public Structure M_RCA_DI_GROUP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' These fields have no modifier, so they are private. Only the New(dummy) constructor sets
        ''' them. A default structure value leaves them and MrdgControlRs as Nothing.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public MrdgDiNo As String
        Public MrdgGroup As String
        Public MrdgStrsUnitCode As String
        Public MrdgPersUnitCode As String
        Public MrdgPersOfficeCode As String
        Public MrdgPersCoverageCode As String
        Public MrdgStrsOvertimeFlag As String
        Public MrdgWscMo As String
        Public MrdgWscDa As String
        Public MrdgWscHr As String
        Public MrdgPersOption As String
        Public MrdgStrsOption As String
        Public MrdgPersBoPercent As Object
        Public MrdgStrsBoPercent As Object
        ''' <summary>
        ''' VBFixedArray(9) declares bounds 0 to 9, which is ten elements. The ReDim in the
        ''' constructor allocates the same ten.
        ''' </summary>
        <VBFixedArray(9), ArraySize(9)> Public MrdgControlRs() As String '+2^48^20^T10^CONTROL R'S
        Public MrdgStrsAc58Pc As String
        Public MrdgStrsRepCcClass As String
        Public MrdgPersDivisionId As String
        Public MrdgRfu As String
        Public MrdgAuditId As String
        Public MrdgAuditDate As Date
        Public MrdgAuditTime As Integer

        ''' <summary>
        ''' The parameter is never read. A structure cannot declare its own parameterless
        ''' constructor, so callers use this overload to get Tag, ExtraData and the ten-element
        ''' array allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ReDim MrdgControlRs(9)
        End Sub

        ''' <summary>
        ''' These shared instances are used only to measure marshaled size, which depends on the
        ''' layout and not on any field values.
        ''' </summary>
        Private Shared sHPInt As M_RCA_DI_GROUP.HPStruct = New M_RCA_DI_GROUP.HPStruct
        Private Shared sQDBIInt As M_RCA_DI_GROUP.QDBIStruct = New M_RCA_DI_GROUP.QDBIStruct
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased, and then only "QDBI" picks that layout; any
            ' other value, including Nothing or "", returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

#End Region

End Class
