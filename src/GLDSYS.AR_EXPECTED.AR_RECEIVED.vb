' Defines two fixed-width text layouts for an accounts-receivable record, HP at 192 characters and
' QDBI at 185, plus a record type with typed public fields. Each layout turns itself into one
' string by marshalling into unmanaged memory and copying the bytes out, and FromString does the
' reverse by copying a padded ANSI string into unmanaged memory and reading a new structure from
' it. The shared layout instances in AR_RECEIVED are only used for sizing, and GetSize picks which
' layout's width applies from a format name. Every helper shows a message box and then rethrows as
' ApplicationException.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text.UnicodeEncoding
Partial Public Class GLDSYS
    Partial Public Structure AR_EXPECTED
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width HP record layout. Each field is a character array whose marshalled length is
        ''' set by SizeConst, and the whole structure only exists to move text into and out of that
        ''' layout.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Fields are placed in declaration order with no gaps, one byte per character.
            ''' Reordering or resizing any field shifts every later offset. For example, No takes
            ''' offsets 4 to 9, Desc takes 24 to 53, and Acctclass takes 54 to 93.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass As Char() '*40   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind As Char() '*1   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag As Char() '*1   char
            ''' <summary>
            ''' Filler keeps its 14 positions (126 to 139) so that Vendor, Po and the audit fields
            ''' stay at their offsets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend Filler As Char() '*14   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Vendor As Char() '*6   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Po As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char() '*4   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char() '*4   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char() '*4   char
            ''' <summary>
            ''' The last field, at offsets 152 to 191. Its end defines the 192-character total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend MapAcctclass As Char() '*40   char
            ''' <summary>
            ''' Produces exactly one character per marshalled byte, so the result is always as long
            ''' as the layout is wide.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is taken from the marshalled layout, not from the managed arrays,
                    ' so it follows the SizeConst values.
                    Dim BytesNeeded As Int32 = Marshal.SizeOf(Me)
                    Dim r(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tmpPtr As IntPtr = Marshal.AllocHGlobal(BytesNeeded)
                    Try
                        ' Copies each character array into its fixed slot in the unmanaged buffer,
                        ' and Marshal.Copy then reads the whole buffer back as bytes.
                        Marshal.StructureToPtr(Me, tmpPtr, True)
                        Marshal.Copy(tmpPtr, r, 0, BytesNeeded)
                    Finally
                        ' Freed after Marshal.Copy has moved the bytes into r, or when
                        ' marshalling throws.
                        Marshal.FreeHGlobal(tmpPtr)
                    End Try
                    Return ByteArrayToString(r)
                Catch ex As Exception
                    ' The user sees the failure first, then the caller gets a new exception. The
                    ' original message and stack trace are folded into its text rather than
                    ' attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new structure from str and leaves Me unchanged. Me is only used
            ''' for its size and its type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' PadRight only lengthens. A longer string is converted whole, and characters
                    ' past the layout width are never read. For example, "0124" padded to 192
                    ' fills RefDist with "01" and RefYear with "24", and every later field with
                    ' spaces.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim st As HPStruct
                    ' PtrToStructure reads the full layout from the start of the buffer, so str
                    ' is padded to at least as many characters as the layout is wide (192 for this
                    ' one).
                    st = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The buffer is released once PtrToStructure has copied its contents into
                    ' managed arrays, so st does not depend on it.
                    Marshal.FreeHGlobal(ptr)
                    Return st
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte through Chr, so values above 127 follow the current ANSI code page. A
            ''' null array yields a string of spaces as long as the sHPInt layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The width is computed before the null check so that the blank fallback
                    ' matches the layout length.
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), len)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, giving two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Fixed-width QDBI record layout. Compared with HP it has wider RefDist, RefYear,
        ''' DateStamp, Acctclass, Amount and audit fields, and it has no DiNo, YrNo or MapAcctclass.
        ''' Desc therefore sits at offsets 27 to 56 instead of 24 to 53.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist As Char() '*3   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear As Char() '*4   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No As Char() '*6   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference As Char() '*6   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc As Char() '*30   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass As Char() '*50   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount As Char() '*16   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind As Char() '*1   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag As Char() '*1   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend Filler As Char() '*14   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Vendor As Char() '*6   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Po As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char() '*8   char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char() '*8   char
            ''' <summary>
            ''' Same conversion as the HP version. The output length is the 185-character QDBI
            ''' width.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BytesNeeded As Int32 = Marshal.SizeOf(Me)
                    Dim r(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tmpPtr As IntPtr = Marshal.AllocHGlobal(BytesNeeded)
                    Try
                        Marshal.StructureToPtr(Me, tmpPtr, True)
                        Marshal.Copy(tmpPtr, r, 0, BytesNeeded)
                    Finally
                        Marshal.FreeHGlobal(tmpPtr)
                    End Try
                    Return ByteArrayToString(r)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same padding and reading steps as the HP version, with str padded to the QDBI width
            ''' instead.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim st As QDBIStruct
                    st = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return st
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The blank fallback for a null array is as wide as the sQDBIInt layout.
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), len)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Output is UTF-16 little-endian, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure AR_RECEIVED
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Public fields, so a default value of this structure leaves Tag and ExtraData as Nothing.
        ''' Only the constructor below creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The trailing width comments give the HP layout's character counts. The QDBI layout uses
        ''' different widths for several of these, such as 16 characters for Amount.
        ''' </summary>
        Public RefDist As String '*2   char
        Public RefYear As String '*2   char
        Public No As String '*6   char
        Public DiNo As String '*2   char
        Public YrNo As String '*2   char
        ''' <summary>
        ''' Held as a Date here although both layouts carry it as characters (4 in HP, 8 in QDBI).
        ''' </summary>
        Public DateStamp As Date '*4   char
        ''' <summary>
        ''' DateEnt, ReconAmount, ReconOb, PostType, UseXrGlObFlag, DebitObjtFlag, DebitObjt and
        ''' SeqNo have no field of the same name in either layout shown.
        ''' </summary>
        Public DateEnt As Date
        Public Desc As String '*30   char
        Public Acctclass As String '*40   char
        ''' <summary>
        ''' Held as a Double, while the layouts store it as 8 characters (HP) or 16 characters
        ''' (QDBI).
        ''' </summary>
        Public Amount As Double '*8   char
        Public GlOb As String '*8   char
        Public ReconAmount As Double
        Public ReconOb As String
        Public Kind As String '*1   char
        Public PostType As String
        Public UseXrGlObFlag As String
        Public DebitObjtFlag As String
        Public DebitObjt As String
        Public Filler As String '*14   char
        Public Deposit As String '*6   char
        Public AuditDate As Date '*4   char
        Public AuditId As String '*4   char
        Public AuditTime As Integer '*4   char
        Public SeqNo As Integer '*4   char
        ''' <summary>
        ''' Never filled with data. These instances only give Marshal.SizeOf a value of each layout
        ''' type to measure.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this one
        ''' takes a string it never reads. Its job is to create Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "QDBI" in any case selects the
        ''' 185-character layout. Any other value, including Nothing or an empty string, gets the
        ''' 192-character HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Comparing after UCase and Trim means " qdbi " also matches.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The width comes from the QDBIStruct field widths, so changing any SizeConst
                    ' there changes this result.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The fallback branch for every other format name. It returns the HP layout
                    ' width.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
        End Function
    End Structure
End Class
