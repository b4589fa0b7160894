Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Partial Public Class RETSYS
#Region "QDBI / MPE common includes code"


#Region "Section For Persistent Storage Masterfile Code for Status Codes and Behaviors - pers_sc"

    Partial Public Structure D_PERS_SC_MAP
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HPStruct is the legacy record image. With the default sequential layout and ANSI char
        ''' marshaling, each Char is one byte, so the record is 2+2+4+2+4+8+4+4+4+4 = 38 bytes.
        ''' Reordering or resizing a field shifts every later field in the stored text.
        ''' </summary>
        Private Structure HPStruct

            '*** Field definitions for Persistent Storage Masterfile - by Directory Code ***

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PscmDiNo() As Char  '*Directory Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PscmDmkDiNo() As Char  '*Directory Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmDmkMapType() As Char  '*Map Type Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PscmDmvkDiNo() As Char  '*Directory Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmDmvkMapType() As Char  '*Map Type Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PscmDmvkMapValue() As Char  '*Mapped Value
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmRepType() As Char  '*Repeating Datatype
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmAuditId() As Char  '*User ID of last update
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmAuditDate() As Char  '*Date of last update
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmAuditTime() As Char  '*Time of last update

            Friend Function AsString() As String

                '**************************************************************************
                'PROCEDURE:     AsString()
                '
                'DESCRIPTION:   Copies the values held in the class to a fixed length string
                '                       returns a trimmed structure record as a string.
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArr((Marshal.SizeOf(Me)) - 1) As Byte
                    ' The buffer, the byte array and the copy all use the same marshaled size of
                    ' 38 bytes, so the string covers the whole record and nothing beyond it.
                    Dim bufferPtr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, bufferPtr, True)
                        Marshal.Copy(bufferPtr, byteArr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(bufferPtr)
                    End Try

                    AsString = ByteArrayToString(byteArr)
                Catch ex As Exception
                    ' Every failure first shows a modal message box, so the call does not return
                    ' until the box is dismissed. It then throws ApplicationException, which keeps
                    ' the original exception only as message and stack trace text, not as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' This returns a new structure. The instance it is called on supplies only its type
            ''' and is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                '**************************************************************************
                'PROCEDURE:     FromString
                '
                'DESCRIPTION:   Copies the values held in a fixed length string to class
                '                       variables
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero.
                    ' PtrToStructure then reads Marshal.SizeOf(Me) bytes from that buffer, so str,
                    ' laid out in field order, is first padded with spaces to 38 characters if
                    ' shorter.
                    Dim bufferPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim structObj As Object = Marshal.PtrToStructure(bufferPtr, Me.GetType)
                    ' If the marshaler returns Nothing, a default structure with every array left
                    ' as Nothing is returned instead of an error.
                    Dim mystr As HPStruct = If((structObj IsNot Nothing), CType(structObj, HPStruct), New HPStruct)
                    Marshal.FreeHGlobal(bufferPtr)

                    FromString = mystr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                '**************************************************************************
                'PROCEDURE:     ByteArrayToString()
                '
                'DESCRIPTION:   Convert Byte array to string variable
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try

                    Dim i As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of spaces, as wide as the size
                        ' Marshal.SizeOf reports for sHPInt.
                        Return New String(CChar(Space(1)), i)
                    End If

                    Dim temp As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the result is as long as the
                        ' record, 38 characters for HPStruct. Zero bytes stay in the text as
                        ' Chr(0), and nothing is trimmed.
                        temp += Chr(b).ToString
                    Next

                    Return temp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                '**************************************************************************
                'PROCEDURE:     StringToByteArray()
                '
                'DESCRIPTION:   Convert String variable to Byte array
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try
                    ' UnicodeEncoding produces two bytes per character, little-endian, so the
                    ' result is twice the text length. A 38-character HP record gives 76 bytes,
                    ' which does not match the one-byte-per-character form that AsString and
                    ' FromString use.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' QDBIStruct is the wider record image, 3+4+8+4+8+8+8 = 43 bytes. It holds one
        ''' three-character directory code where HPStruct holds three two-character copies, and it
        ''' widens the audit fields from 4 to 8 characters each.
        ''' </summary>
        Private Structure QDBIStruct

            '*** Field definitions for Persistent Storage Masterfile - by Directory Code ***

            '*Directory Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend PscmDiNo() As Char

            '*Map Type Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmDmkMapType() As Char

            '*Mapped Value
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PscmDmvkMapValue() As Char

            '*Repeating Datatype
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PscmRepType() As Char

            '*User ID of last update
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PscmAuditId() As Char

            '*Date of last update
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PscmAuditDate() As Char

            '*Time of last update
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PscmAuditTime() As Char

            Friend Function AsString() As String

                '**************************************************************************
                'PROCEDURE:     AsString()
                '
                'DESCRIPTION:   Copies the values held in the class to a fixed length string
                '                       returns a trimmed structure record as a string.
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    27Feb2011   Initial coding
                '                      
                '**************************************************************************

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArr((Marshal.SizeOf(Me)) - 1) As Byte
                    ' The buffer, the byte array and the copy all use the same marshaled size of
                    ' 43 bytes.
                    Dim bufferPtr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, bufferPtr, True)
                        Marshal.Copy(bufferPtr, byteArr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(bufferPtr)
                    End Try

                    AsString = ByteArrayToString(byteArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct

                '**************************************************************************
                'PROCEDURE:     FromString
                '
                'DESCRIPTION:   Copies the values held in a fixed length string to class
                '                       variables
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The same rule applies to the wider layout. StringToHGlobalAnsi writes one
                    ' byte per character, and PtrToStructure reads 43 bytes, so a shorter str is
                    ' first padded with spaces to 43 characters.
                    Dim bufferPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim structObj As Object = Marshal.PtrToStructure(bufferPtr, Me.GetType)
                    Dim mystr As QDBIStruct = If((structObj IsNot Nothing), CType(structObj, QDBIStruct), New QDBIStruct)
                    Marshal.FreeHGlobal(bufferPtr)

                    FromString = mystr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                '**************************************************************************
                'PROCEDURE:     ByteArrayToString()
                '
                'DESCRIPTION:   Convert Byte array to string variable
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try

                    Dim i As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of spaces, as wide as the size
                        ' Marshal.SizeOf reports for sQDBIInt.
                        Return New String(CChar(Space(1)), i)
                    End If

                    Dim temp As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the result is 43 characters.
                        ' Zero bytes stay in the text as Chr(0), and nothing is trimmed.
                        temp += Chr(b).ToString
                    Next

                    Return temp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                '**************************************************************************
                'PROCEDURE:     StringToByteArray()
                '
                'DESCRIPTION:   Convert String variable to Byte array
                '
                'CHANGE LOG:    Date    What
                ' 
                '                    04Jan2011   Expand to QDBI (64b)
                '                      
                '**************************************************************************

                Try
                    ' UnicodeEncoding gives two bytes per character here too, so a 43-character
                    ' record turns into 86 bytes rather than the 43 of the marshaled layout.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

#End Region

#Region "Section For Persistent Storage Masterfile Code for Users Utility - pers_sc_use"

    Partial Public Structure D_PERS_SC_USE_TY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Class Variables"

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PscuDiNo As String
        Public PscuType As String
        Public PscuDtkDiNo As String
        Public PscuDtkType As String
        Public PscuAccessFlag As String
        Public PscuMiscFlag02 As String
        Public PscuMiscFlag03 As String
        Public PscuMiscFlag04 As String
        Public PscuMiscFlag05 As String
        Public PscuMiscFlag06 As String
        Public PscuMiscFlag07 As String
        Public PscuMiscFlag08 As String
        Public PscuMiscFlag09 As String
        Public PscuMiscFlag10 As String
        Public PscuAuditId As String
        ''' <summary>
        ''' The audit date and time are typed here as DateTime and Integer, while both record
        ''' layouts store them as fixed-width character fields.
        ''' </summary>
        Public PscuAuditDate As DateTime
        Public PscuAuditTime As Integer

        ''' <summary>
        ''' These shared default instances are used here only as arguments to Marshal.SizeOf to
        ''' measure the two layouts.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#End Region

#Region "Constructors"

        ''' <summary>
        ''' The dummy argument is ignored. A Structure cannot declare a parameterless Sub New, and a
        ''' default value leaves Tag and ExtraData as Nothing, so this overload has to be called
        ''' before ExtraData is used. All other fields keep their default values.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            '**************************************************************************
            'PROCEDURE:     New
            '
            'DESCRIPTION:   Re-initializes the class
            '
            'CHANGE LOG:    Date    What
            ' 
            '                    10Feb2011   If additional properties added, clean them up here
            '                      
            '**************************************************************************

            'This will clean up/recreate any newly added properties.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Only "QDBI", after trimming and upper-casing, selects the wider layout. Any other value,
        ''' including Nothing or an empty string, returns the size of the legacy HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            '**************************************************************************
            'PROCEDURE:     GetSize
            '
            'DESCRIPTION:   Purpose of this function is to provide the size of the
            '               structure using the Marshaling capability
            '               of the .NET framework.
            '
            'CHANGE LOG:    Date    What
            ' 
            '                    04Jan2011   Expand to QDBI (64b)
            '**************************************************************************

            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

#End Region

    End Structure

#End Region

#End Region

End Class
