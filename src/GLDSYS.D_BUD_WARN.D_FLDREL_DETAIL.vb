' Defines two record layouts inside the partial GLDSYS class, plus the code that turns one of them
' into fixed-width text and back. The nested QDBIStruct of D_BUD_WARN is a flat run of
' fixed-length Char arrays. FromString pads a string to the marshaled size and reads it into a new
' instance through unmanaged memory. AsString does the reverse: it writes an instance to unmanaged
' memory and hands the bytes to ByteArrayToString to rebuild a string. D_FLDREL_DETAIL keeps its
' record as ordinary managed fields and exposes GetSize, which measures one of two shared layout
' instances depending on a format name; every routine catches its own failure, shows a message box
' and throws an ApplicationException carrying the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text


#Region "INTERNAL"
Partial Public Class GLDSYS

#Region "GLDSYTED.CBL"
#Region "D-BUD-WARN-RECORD"
    Partial Public Structure D_BUD_WARN
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Field widths come only from the SizeConst values: 3 + 8 + 2 for the leading fields, 24 ×
        ''' 8 twice and 24 × 4 three times, 685 characters in all. Marshal.SizeOf over this
        ''' structure is the record length that AsString, FromString and ByteArrayToString work
        ''' with.
        ''' </summary>
        Private Structure QDBIStruct
            'Size of data type =          3 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            'Size of data type =          8 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EffThruDate() As Char
            'Size of data type =          2 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            'Size of data type =        192 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_1() As Char
            ''' <summary>
            ''' A Visual Basic structure lays out its members sequentially in declaration order, so
            ''' each field's offset in the text is the sum of the widths before it. Reordering,
            ''' removing or resizing any member shifts every later offset and breaks strings written
            ''' by AsString or read by FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_24() As Char
            'Size of data type =        192 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_24() As Char
            'Size of data type =         96 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_1() As Char
            ''' <summary>
            ''' The three warning-level groups follow the same numbered pattern at width 4 instead
            ''' of 8; with 24 slots each they add 3 × 96 = 288 characters to the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl1_24() As Char
            'Size of data type =         96 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl2_24() As Char
            'Size of data type =         96 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WarnLvl3_24() As Char

            ''' <summary>
            ''' Serializes the current field values. The structure is marshaled into a block of
            ''' unmanaged memory of exactly its marshaled size, copied back into a managed byte
            ''' array, and turned into one character per byte, so the result's length equals
            ''' Marshal.SizeOf(Me).
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The byte array is declared with upper bound size − 1, so a size of 685 gives
                    ' 685 elements, matching the byte count that Copy reads below.
                    Dim ArraySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(ArraySize)

                    Try
                        ' StructureToPtr places each Char array at its offset in the buffer, and
                        ' Copy then reads exactly ArraySize bytes, so buffer and array must stay
                        ' the same size.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, byteArr, 0, ArraySize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws, before the outer Catch reports the error.
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    ' byteArr is always allocated above, so the blank-record branch of
                    ' ByteArrayToString is not reached from here.
                    Return ByteArrayToString(byteArr)
                Catch ex As Exception
                    ' The message box waits for the user before the rethrow. The new exception
                    ' keeps the original message and stack trace only as text, with no inner
                    ' exception attached.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a string into a new QDBIStruct and returns it; Me is read only for its size
            ''' and type and stays unchanged, so callers must use the return value. Example: "ABC"
            ''' is padded with spaces to the full record length, so DiNo receives "ABC" and every
            ''' other field is all spaces. A Nothing argument fails in PadRight and comes back as an
            ''' ApplicationException.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' PadRight never shortens, and the ANSI copy has at least one byte per
                    ' character, so the unmanaged block holds at least a full record for
                    ' PtrToStructure to read. A longer string only has its leading record-length
                    ' bytes used.
                    Dim ArraySize As Integer = Marshal.SizeOf(Me)
                    'Buffering the structure into unmanaged memory
                    Dim theStructPointer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(ArraySize))
                    'Converting a pointer to a structure into the structure
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(theStructPointer, Me.GetType), QDBIStruct)
                    ' The unmanaged copy is released before returning; result already holds
                    ' managed arrays filled from it.
                    Runtime.InteropServices.Marshal.FreeHGlobal(theStructPointer)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string that AsString returns. Each byte becomes one character through
            ''' Chr, so output length equals input length, and bytes above 127 map through the
            ''' current ANSI code page. A Nothing array instead yields a blank record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string, and with Option Strict Off it
                        ' converts to its single Char. The result is DataSize spaces, for example
                        ' 685 spaces when the marshaled size of sQDBIInt is 685.
                        Return New String(Space(1), DataSize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each bin As Byte In byteArray
                            sb.Append(Chr(bin))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Not needed...but stays for logical purposes
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "AB" becomes four bytes.
                    ' This differs from ByteArrayToString, which treats each byte as one
                    ' character.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_BUD_WARN.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region
#End Region


#Region "GLDSYTEM.CBL"
#Region "FIELD-RELEASE-DETAIL"
    Partial Public Structure D_FLDREL_DETAIL
        Implements IMasterfileRetriever

        '********************CONSTANTS AND PRIVATE VARIABLE DECLARATIONS********************
        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and FldrelDFieldValue are reference types and stay Nothing unless the
        ''' structure is built through the String constructor below. A default instance has none of
        ''' them allocated.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public FldrelDId As String
        ''' <summary>
        ''' ArraySize is an attribute from the imported base library recording 5. The constructor
        ''' matches it by allocating the array with upper bound 5.
        ''' </summary>
        <ArraySize(5)> Public FldrelDFieldValue() As String
        Public FldrelDIdKey As String
        Public FldrelDRuleType As String
        Public FldrelDEnabledFlag As String
        Public FldrelDYearStart1 As String
        Public FldrelDYearEnd1 As String
        Public FldrelDYearStart2 As String
        Public FldrelDYearEnd2 As String
        Public FldrelDYearStart3 As String
        Public FldrelDYearEnd3 As String
        Public FldrelDYearStart4 As String
        Public FldrelDYearEnd4 As String
        ''' <summary>
        ''' These dates and the Integer audit time are plain managed values with no marshaling width
        ''' here. That is why GetSize measures the separate layout instances rather than this
        ''' structure.
        ''' </summary>
        Public FldrelDCdeModDate As Date
        Public FldrelDAuditDate As Date
        Public FldrelDAuditId As String
        Public FldrelDAuditTime As Integer

        ''' <summary>
        ''' Default instances shared by every D_FLDREL_DETAIL. GetSize reads only their marshaled
        ''' sizes, never their field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        '********************Class Interface - structure*****************

        Sub New(ByVal dummy As String)
            ' A structure cannot declare a parameterless Sub New, so the unused dummy argument is
            ' what gives callers a constructor that allocates the reference fields.
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 5 gives six slots, indices 0 through 5, each Nothing until
            ' assigned.
            FldrelDFieldValue = New String(5) {}
        End Sub

        ''' <summary>
        ''' Returns the byte width of one record in the named storage format. Only "QDBI", after
        ''' trimming and upper-casing, selects the QDBIStruct size; any other value, including
        ''' Nothing or an empty string, gets the HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' UCase runs before Trim, so " qdbi " also matches; anything else, such as "QDBI2",
            ' takes the other branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf throws ArgumentException when a type cannot be marshaled, and
                    ' that is the failure this Catch would report under the GetSizeQDBI label.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Every other format name lands in this branch, so its errors carry the
                    ' GetSizeMPE label whatever string was passed.
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region
#End Region

End Class
#End Region
