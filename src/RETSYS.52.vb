' Declares parts of the RETSYS masterfile record structures: a fixed-layout QDBIStruct nested in
' M_RCA_DI_GROUP, with helpers that convert between strings, bytes and that layout, and the
' M_RCA_GLOBAL record with its fields and a size query. FromString copies a padded ANSI string
' into unmanaged memory and reads the structure back out of it. GetSize reports the marshalled
' size of either the QDBI or the HP layout, chosen by a format name. Every helper shows a message
' box on failure and then rethrows as ApplicationException, so callers get both a dialog and an
' exception.
Option Strict Off
Option Explicit On

Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetShared.QGlobal
Imports LorroZo.TELTANORNetShared.QFileException
Imports LorroZo.GlobalsModule
Imports System.Runtime.InteropServices

Partial Public Class RETSYS

    '   Masterfile RETSYS

    Partial Public Structure M_RCA_DI_GROUP

        Partial Private Structure QDBIStruct

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is padded with spaces to the marshalled size so the unmanaged
                    ' buffer is at least as long as the structure PtrToStructure reads; with a
                    ' size of 40, a 10-character string becomes 40 characters. A longer string is
                    ' passed as is, and Nothing is passed without padding.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    Dim result As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The buffer is released only after PtrToStructure has copied its contents
                    ' into the managed result, so the returned value does not depend on the freed
                    ' memory.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function    'FromString

            ''' <summary>
            ''' Each byte becomes one character through Chr, so bytes 65 and 66 give "AB". A Nothing
            ''' array instead yields a string of spaces as long as the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        result &= Chr(b).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function    'ByteArrayToString

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character, so "AB" gives 65, 0,
            ''' 66, 0. This differs from ByteArrayToString, which maps one byte to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function    'StringToByteArray

        End Structure   'QDBIStruct

    End Structure   'M_RCA_DI_GROUP

    Partial Public Structure M_RCA_GLOBAL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The argument's value is never read. Calling this constructor is what allocates Tag,
        ''' ExtraData and the arrays, which a default structure leaves as Nothing. ReDim takes upper
        ''' bounds, so MrgStrsSubAc gets six elements (0 to 5) and each comment array gets ten (0 to
        ''' 9), all starting as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim MrgStrsSubAc(5)
            ReDim MrgCommentType(9)
            ReDim MrgCommentFlag(9)
        End Sub

        ''' <summary>
        ''' Tag and ExtraData are given new instances only by the String constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public MrgDiNo As String
        Public MrgStrsEmployerNo As String
        Public MrgPersEmployerNo As String
        Public MrgPersOfficeCode As String
        Public MrgRegPersCc As String
        Public MrgModPersCc As String
        Public MrgPersCcRfu1 As String
        Public MrgPersCcRfu2 As String
        Public MrgStrsOvertimeFlag As String
        Public MrgStripPers As String
        Public MrgStripStrs As String
        <ArraySize(5)>
        Public MrgStrsSubAc() As String
        Public MrgWscMo As String
        Public MrgWscDa As String
        Public MrgWscHr As String
        Public MrgSubHoursDay As Double
        <ArraySize(9)>
        Public MrgCommentType() As String
        <ArraySize(9)>
        Public MrgCommentFlag() As String
        Public MrgPersEmployerId As String
        Public MrgRfu As String

        Public MrgAuditId As String
        Public MrgAuditDate As Date
        Public MrgAuditTime As Integer

        ''' <summary>
        ''' In the shown code, these shared values are read only as arguments to Marshal.SizeOf,
        ''' where their type's layout matters and their contents do not.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

#Region "Utilities"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the match; every other value, including
            ' Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' For example, " qdbi " takes this branch, while "MPE" or an empty string falls
                ' through to the HP branch below.
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function    'GetSize

#End Region

    End Structure   'M_RCA_GLOBAL

End Class   'RETSYS
