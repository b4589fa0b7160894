' Defines fixed-width record layouts and turns them into strings and back for two master files,
' D_FUNDS_XFR and D_GL_CONTROL. D_FUNDS_XFR_DEF holds two nested layouts, HPStruct and QDBIStruct,
' each a run of fixed-length Char arrays that marshal to one contiguous block. AsString copies a
' layout through an unmanaged buffer into bytes, and ByteArrayToString maps each byte to one
' character. FromString goes the other way: it pads the text to the layout width and reads it back
' into a new layout value. D_GL_CONTROL carries the typed record fields, and its GetSize picks the
' layout width from a format name so a caller can size the block before passing it to Adabas.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

#Region " Masterfile structures "

    Partial Public Structure D_FUNDS_XFR_DEF
        Implements TELTANORNetBase.IMasterfileRetriever

        ' ======================================================================
        '  Master File Name: D_FUNDS_XFR = 
        ' Alternate Key Number: 0
        ' ======================================================================

        ' ----------------------------------------------------------------------
        ' This determines the size of the block you must pass to Adabas
        ' ----------------------------------------------------------------------

        Private Structure HPStruct

            ''' <summary>
            ''' Field order and SizeConst values fix every byte offset in the block, so inserting,
            ''' removing or resizing a field shifts all later fields. With the default ANSI
            ''' marshaling each Char takes one byte, so FxdName starts at offset 18
            ''' (2+2+2+4+2+2+2+1+1) and the whole layout is 164 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdRefDist() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdRefYear() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdRefType() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdClass() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdDiNo() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdYrNo() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdType() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FxdCtl() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FxdRfu1() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FxdName() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend FxdAcctclass() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdDueFromOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdDueToOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdVdNo() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdPaymentOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend FxdRfu2() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdAuditDate() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdAuditId() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdAuditTime() As Char


            '=========================================================================
            Friend Function AsString() As String
                Dim someBytes() As Byte
                Dim myLen As Integer

                Try

                    ' SizeOf reports the marshaled width, which is the sum of the SizeConst values
                    ' rather than the size of the managed arrays.
                    myLen = Marshal.SizeOf(Me)
                    ' The array is sized to exactly the marshaled width, so Marshal.Copy below
                    ' fills every element.
                    ReDim someBytes(Marshal.SizeOf(Me) - 1)
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(myLen)
                    ' StructureToPtr copies the fields into the unmanaged buffer, and Marshal.Copy
                    ' pulls them back as bytes. The buffer is freed after that copy finishes, or
                    ' when either call throws.
                    Try
                        Marshal.StructureToPtr(Me, pStr, True)
                        Marshal.Copy(pStr, someBytes, 0, myLen)
                    Finally
                        Marshal.FreeHGlobal(pStr)
                    End Try

                    ' Each byte becomes one character, so the string has the same length as the
                    ' layout, 164 for this structure.
                    AsString = ByteArrayToString(someBytes)

                Catch ex As Exception
                    ' Every handler in this file shows the message box first and then throws, so
                    ' the caller still sees a failure after the user closes the dialog. The new
                    ' exception carries the original message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new layout value and leaves Me unchanged, so the caller must use the
            ''' result. Me supplies only the size and the runtime type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As GLDSYS.D_FUNDS_XFR_DEF.HPStruct
                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' The string is copied out as ANSI bytes. PtrToStructure then reads a full
                    ' record width from this buffer, so a shorter string is first padded with spaces
                    ' to the length of the layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' Only the first len bytes of the buffer are read, so any text past the layout
                    ' width is ignored. For example, "12" padded to 164 characters fills
                    ' FxdRefDist with "12" and every later field with spaces.
                    Dim temp As D_FUNDS_XFR_DEF.HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), D_FUNDS_XFR_DEF.HPStruct)
                    ' The buffer is freed only after PtrToStructure has copied its contents into
                    ' temp.
                    Marshal.FreeHGlobal(ptr)
                    FromString = temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '=========================================================================
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' The width comes from the shared sHPInt instance and is used only for the
                    ' Nothing case below.
                    Dim len As Integer = Marshal.SizeOf(GLDSYS.D_FUNDS_XFR_DEF.sHPInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of full width instead of an empty
                        ' string, so callers always get a string of layout length.
                        Return New String(CChar(Space(1)), len)
                    End If

                    Dim result As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the ANSI code page to one character. For
                        ' example, bytes 65 and 66 give "AB".
                        result.Append(Chr(b))
                    Next

                    ' Return the result.
                    Return result.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Unlike AsString, this produces UTF-16 bytes, two per character, so its output is
            ''' twice the string length and does not match the one-byte-per-field layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    ' UnicodeEncoding here is little-endian, and GetBytes adds no byte-order mark.
                    ' For example, "AB" becomes 65, 0, 66, 0.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ' ----------------------------------------------------------------------
        ' This determines the size of the block you must pass to Adabas
        ' ----------------------------------------------------------------------
        Private Structure QDBIStruct

            ''' <summary>
            ''' This layout covers the same record as HPStruct with different widths and without the
            ''' DiNo, YrNo and Type fields. FxdName starts at offset 15 (3+4+2+4+1+1), and the whole
            ''' block is 183 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FxdRefDist() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdRefYear() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FxdRefType() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdClass() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FxdCtl() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FxdRfu1() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FxdName() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend FxdAcctclass() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdDueFromOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdDueToOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FxdVdNo() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdPaymentOb() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend FxdRfu2() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdAuditDate() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdAuditId() As Char
            ' -----------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FxdAuditTime() As Char

            '=========================================================================
            Friend Function AsString() As String
                Dim someBytes() As Byte
                Dim myLen As Integer

                Try

                    ' The steps match HPStruct.AsString, but the width differs, so the resulting
                    ' string is 183 characters long.
                    myLen = Marshal.SizeOf(Me)
                    ReDim someBytes(Marshal.SizeOf(Me) - 1)
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(myLen)
                    ' StructureToPtr copies the fields into the unmanaged buffer, and Marshal.Copy
                    ' pulls them back as bytes. The buffer is freed after that copy finishes, or
                    ' when either call throws.
                    Try
                        Marshal.StructureToPtr(Me, pStr, True)
                        Marshal.Copy(pStr, someBytes, 0, myLen)
                    Finally
                        Marshal.FreeHGlobal(pStr)
                    End Try

                    AsString = ByteArrayToString(someBytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Like HPStruct.FromString, this returns a new value and leaves Me unchanged, and text
            ''' beyond 183 characters is ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As GLDSYS.D_FUNDS_XFR_DEF.QDBIStruct

                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' The string is copied out as ANSI bytes. PtrToStructure then reads a full
                    ' record width from this buffer, so a shorter string is first padded with spaces
                    ' to the length of the layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' The padded buffer is read against the QDBI field order, so a string laid out
                    ' for HPStruct would place its fields at the wrong offsets here.
                    Dim temp As D_FUNDS_XFR_DEF.QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), D_FUNDS_XFR_DEF.QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = temp

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            '=========================================================================
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' The width comes from the shared sQDBIInt instance and is used only when the
                    ' array is missing.
                    Dim len As Integer = Marshal.SizeOf(GLDSYS.D_FUNDS_XFR_DEF.sQDBIInt)

                    If byteArray Is Nothing Then
                        ' For a missing array, the result is a string of spaces the width of the
                        ' QDBI layout.
                        Return New String(CChar(Space(1)), len)
                    End If

                    Dim result As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Each byte maps to one character, so the output length equals the byte
                        ' count.
                        result.Append(Chr(b))
                    Next

                    ' Return the result.
                    Return result.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' The output is two bytes per character, the same as StringToByteArray in
                    ' HPStruct.
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure
#End Region


#Region " Masterfile class "

    Partial Public Structure D_GL_CONTROL
        Implements TELTANORNetBase.IMasterfileRetriever

        ' ======================================================================
        '  Master File Name: D_GL_CONTROL = 
        ' Alternate Key Number: 0
        ' ======================================================================

        Public Tag As Object
        ''' <summary>
        ''' This field is Nothing unless the constructor that takes a string argument has run. A
        ''' value made with the default New or left uninitialized has no dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' A plain flag that nothing in this structure sets or reads; whoever changes the fields is
        ''' responsible for it.
        ''' </summary>
        Public IsDirty As Boolean


        ''' <summary>
        ''' These are typed values such as Double, Date and Integer, while the marshaled layouts
        ''' hold only fixed-width characters. The fields carry no length or range checks of their
        ''' own.
        ''' </summary>
        Public RefDist As String
        Public RefYear As String
        Public Code As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public TransCode As String
        Public Acctclass As String
        ''' <summary>
        ''' This is held as a Double, so its decimal amounts are binary approximations.
        ''' </summary>
        Public Amount As Double
        Public Desc As String
        Public TransSeq As Integer
        Public ArFlag As String
        Public MiscFlag As String
        Public Rfu As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' These shared default instances exist so GetSize can ask Marshal.SizeOf for a width
        ''' without building a record. The width depends only on the type, not on the field values.
        ''' </summary>
        Private Shared sHPInt As New GLDSYS.D_GL_CONTROL.HPStruct
        Private Shared sQDBIInt As New GLDSYS.D_GL_CONTROL.QDBIStruct

        ' ----------------------------------------------------------------------
        ' Cannot assign an Initialize clause.
        ' ----------------------------------------------------------------------
        Public Sub New(ByVal dummy As String)

            ' A structure cannot declare its own parameterless constructor, so the string argument
            ' is ignored and serves only to select this constructor, which creates Tag and
            ' ExtraData.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

        End Sub
#End Region


#Region " Public Methods "

        '=========================================================================
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            '---------------------------------------------------------------------
            ' We provide this so that you can determine the size of the block
            ' so you can size an array and pass it to Adabas
            '---------------------------------------------------------------------

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This returns the QDBI layout width, which a caller uses to size the byte
                    ' array before passing it to Adabas.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    ' The messages name the QDBI and MPE paths so that a failure shows which
                    ' layout was being measured. As elsewhere, the message box appears before the
                    ' throw.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' Any format name other than QDBI lands here, including an empty string or
                    ' Nothing, so a misspelled name silently gives the HP width. The name is
                    ' trimmed and upper-cased first, so " qdbi " selects QDBI.
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

#Region " Internal Structure "


#End Region

    End Structure

End Class
