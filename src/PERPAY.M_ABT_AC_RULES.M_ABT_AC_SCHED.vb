' Lays out the accrual schedule record as a byte-packed ANSI structure, and converts the rule
' file's QDBI record to and from a string. AsString marshals the structure into unmanaged memory,
' copies the bytes out and turns each byte into one character. FromString reverses this by turning
' the string back into ANSI bytes and reading a structure from them. GetSize reports the
' marshalled size of either the QDBI or the HP layout, read from shared instances. Each conversion
' failure is shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports LorroZo.TELTANORNetBase



Partial Public Class PERPAY


    Partial Public Structure M_ABT_AC_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        '*DESCRIPTION Compute Schedule rule file
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Returns the record as a string with one character per marshalled byte, so its length
            ''' equals Marshal.SizeOf of the structure; FromString reads such a string back.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is sized exactly to the record, and the Finally frees it
                    ' whether or not the copy succeeds.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' For example, a 200-byte record becomes a 200-character string.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error is shown to the user before being rethrown; the new exception
                    ' carries the message and stack trace as text but not the original exception
                    ' object.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer
                    Dim tmpData As New QDBIStruct
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is turned back into ANSI bytes, one per character, and
                    ' PtrToStructure reads a full record from them, so a shorter string is first
                    ' padded with spaces to the record size in characters.
                    Dim tmpPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure builds a new QDBIStruct from the unmanaged bytes; Me supplies
                    ' only the type and size, so this instance is left unchanged and the parsed
                    ' record comes back through the return value.
                    tmpData = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(tmpPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(tmpPtr)
                    FromString = tmpData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' mysize is used only when byteArray is Nothing, giving a blank record of
                    ' spaces the length of the marshalled QDBI size.
                    Dim mysize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If IsNothing(byteArray) Then
                        Return New String(CChar(Microsoft.VisualBasic.Space(1)), mysize)
                    End If
                    Dim buf As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte value from 0 to 255 to a single character, which
                        ' keeps the string length equal to the byte count.
                        buf.Append(Chr(b))
                    Next
                    Return buf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character (UTF-16, little-endian), so
                    ' this output is twice the string length, unlike the one-byte-per-character
                    ' form that ByteArrayToString produces.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    '---------End Structure----------------------

    '-----------------------------------------------------------------------------
    '----------Start Structure---------------------------------------
    '*FILE Accrual schedule file
    'NOTE THE MDF FILE IS DEFINED AS PERPAY.MDF
    '*DATASET ABT-AC-SCHED

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Partial Public Structure M_ABT_AC_SCHED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are allocated only by the New(dummy) constructor; a default instance
        ''' leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'added tag(8/24/04)

        '* ACS-DI-NO		PIC 99X(08).
        Public AcsDiNo As String
        '* ACS-CODE		PIC X(15).
        Public AcsCode As String
        '* ACS-NAME		PIC X(30).
        Public AcsName As String
        '* ACS-ABBR-NAME	PIC X(10).
        Public AcsAbbrName As String
        Public AcsRollCode As String
        ''' <summary>
        ''' VBFixedArray(19) sets an upper bound of 19, so the array holds 20 entries, indexes 0 to
        ''' 19; the ReDim in New uses the same bound.
        ''' </summary>
        <ArraySize(19), VBFixedArray(19)>
        Public AcsLvgrp() As String
        '* ACS-MONTH-IND	PIC X(01) OCCURS 12.
        <ArraySize(11), VBFixedArray(11)>
        Public AcsMonthInd() As String
        '* METADATA INFO
        Public AcsAuditId As String
        Public AcsAuditDate As Date
        Public AcsAuditTime As Int32

        ''' <summary>
        ''' Shared instances whose marshalled sizes are read by GetSize and ByteArrayToString
        ''' without building a record. Every FromString call on any instance overwrites them; they
        ''' only carry data between the parse and the field copies within a single call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the unused dummy argument gives
        ''' callers a way to get an instance with its reference fields and arrays allocated; the
        ''' String fields are still Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim AcsLvgrp(19)
            ' ReDim AcsMonthInd(11) gives 12 slots, one per month, matching the OCCURS 12 layout.
            ReDim AcsMonthInd(11)
        End Sub


        ''' <summary>
        ''' Returns the byte length of one record in the chosen format, taken from the shared
        ''' instances so no record has to be built; for example, " qdbi " is trimmed and upper-cased
        ''' to "QDBI" and returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The check is against "QDBI" after trimming and upper-casing; any other value,
            ' including Nothing, returns the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Failures in the HP branch are reported under the GetSizeMPE label.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
    '---------End Structure----------------------


End Class
