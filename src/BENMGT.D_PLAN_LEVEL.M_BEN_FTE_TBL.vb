' Converts fixed-layout records between their marshalled byte form and strings with one character
' per byte, and reports how many bytes a record takes in either of two layouts. AsString copies
' the structure into unmanaged memory, reads those bytes back and passes them to
' ByteArrayToString. FromString goes the other way: it places an ANSI string in unmanaged memory
' and reads a structure from it. M_BEN_FTE_TBL holds the record's fields, and GetSize measures a
' shared default instance of the layout that the format name selects. Every method shows a message
' box on failure and then throws an ApplicationException carrying the original message and stack
' trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class BENMGT


    Partial Public Structure D_PLAN_LEVEL

        Partial Private Structure QDBIStruct

            Friend Function AsString() As String
                Try
                    ' The unmanaged block and the byte array both take their size from
                    ' Marshal.SizeOf, so the copy holds exactly the marshalled layout, including
                    ' any padding in it.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Freeing the block in Finally releases it even when marshalling or the
                        ' copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The returned string has one character per byte, so its length equals the
                    ' marshalled size of the structure.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full structure size from this block, so a shorter
                    ' input is first padded with spaces to that many ANSI characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads only the layout's size from the start of the block, so
                    ' any characters past that length are ignored.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' An array that is Nothing yields a string of spaces as long as the QDBI
                        ' layout, the same filler FromString pads with.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte value to a single character, so the bytes 65, 66, 67
                        ' produce "ABC".
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "AB" gives 4 bytes. Its
                    ' output therefore differs in length from the one-byte-per-character strings
                    ' that ByteArrayToString builds.
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure M_BEN_FTE_TBL
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public BftDist As String
        Public BftBuNo As String
        Public BftAllocOpt As String
        Public BftAllocExt As String
        Public BftType As String
        Public BftPlan As String
        Public BftLevel As String
        Public BftDateStart As Date
        Public BftEmpxAmtFlag As String
        <ArraySize(19)> Public BftBenFteLo() As Double
        <ArraySize(19)> Public BftBenFteHi() As Double
        <ArraySize(19)> Public BftBenEmpeAmt() As Double
        <ArraySize(19)> Public BftBenEmprAmt() As Double
        Public BftRfuFlag3 As String
        Public BftRfuFlag4 As String
        Public BftAuditDate As Date
        Public BftAuditTime As Integer
        Public BftAuditId As String


        ''' <summary>
        ''' The parameter is never read. Calling this constructor is what allocates ExtraData and
        ''' the four arrays, which a default-initialized structure leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 19 gives each array 20 elements, at indexes 0 to 19,
            ' and each element starts at 0.0.
            ReDim Me.BftBenFteLo(19)
            ReDim Me.BftBenFteHi(19)
            ReDim Me.BftBenEmpeAmt(19)
            ReDim Me.BftBenEmprAmt(19)
        End Sub

        ''' <summary>
        ''' These shared default instances hold no data. GetSize passes them to Marshal.SizeOf only
        ''' to measure each layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased first, so "qdbi" also selects that layout. Any
            ' other value, including Nothing, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
