' Converts fixed-width text records to and from marshaled structures, and holds the in-memory
' fields of a plan-level record. QDBIStruct lays out a record as fixed-width Char arrays. AsString
' marshals the structure to unmanaged memory and reads each byte back as one character. FromString
' pads an ANSI string to the record width and marshals it back into a new structure.
' D_PLAN_LEVEL's GetSize picks a layout width from a format name, and its public fields carry a
' plan's amounts, dates and audit data. Every helper reports a failure by showing a modal message
' box and then throwing an ApplicationException with the same text.
Option Strict On
Option Explicit On

Imports System.ComponentModel.DataObjectAttribute
Imports System.ComponentModel.DataObjectMethodAttribute
Imports System.ComponentModel.DataObjectMethodType
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.DataUtilities

Partial Public Class BENMGT
    Partial Public Structure D_EMP_DED_SCHED

#Region "Retriever"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character, so "AB"
            ''' becomes 4 bytes, and the result is not the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)

                Catch ex As Exception
                    ' The dialog blocks until it is dismissed, and only then does the exception
                    ' reach the caller.
                    MsgBox(String.Concat("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    ' The original exception is not passed as InnerException, so only its message
                    ' and stack trace survive, as text.
                    Throw New ApplicationException(String.Concat("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The SizeConst values fix each field's width when the structure is marshaled, so field
        ''' order and widths define the record layout: 3 + 9 + 20×2 employee slots + 20×2 employer
        ''' slots + 3×8 audit fields = 116 characters.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend BdsDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend BdsSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmpeDs_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BdsEmprDs_20 As Char()
            ''' <summary>
            ''' The three audit fields are each 8 characters wide and close the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BdsAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BdsAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BdsAuditId As Char()
            ''' <summary>
            ''' Builds the record text by marshaling the structure and then reading the raw bytes
            ''' back.
            ''' </summary>
            Friend Function AsString() As String
                Dim rtn As String
                Try
                    ' The size comes from the declared layout and not from the current contents,
                    ' so both the buffer and the array get the full record width.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' The unmanaged block now holds the record in marshaled form, with each
                        ' field at the offset its declaration order and SizeConst give it.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even if StructureToPtr
                        ' or Copy throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte maps to one character, so the returned string has exactly size
                    ' characters.
                    rtn = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox(String.Concat("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
                Return rtn
            End Function
            ''' <summary>
            ''' The instance this is called on is used only for its type and size, and the parsed
            ''' record is returned as a new value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim rtn As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes with a trailing null. The record is
                    ' read from the start of this block, so a shorter str is padded with spaces
                    ' to the full record width.
                    Dim ptr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the unmanaged bytes into a new managed object, so the
                    ' block can be freed afterwards without affecting the result.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' If the call yields Nothing, a default QDBIStruct with all its arrays unset
                    ' is returned instead.
                    Dim rtnStruct As QDBIStruct = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    rtn = rtnStruct
                Catch ex As Exception
                    MsgBox(String.Concat("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
                Return rtn
            End Function
            ''' <summary>
            ''' A Nothing array gives a string of spaces as wide as the QDBI record, so a caller
            ''' always gets a full-width value.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim strValueOfByteArray As String

                Try
                    ' The shared instance only supplies the type, and the size comes from the
                    ' layout declarations.
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        strValueOfByteArray = New String(CChar(Space(1)), size)
                        Return strValueOfByteArray
                    End If
                    Dim strmessage As New System.Text.StringBuilder
                    For Each code As Byte In byteArray
                        ' Chr turns each byte into one character through the current code page,
                        ' and a zero byte becomes a null character rather than being dropped.
                        strmessage.Append(Chr(code))
                    Next
                    strValueOfByteArray = strmessage.ToString
                Catch ex As Exception
                    MsgBox(String.Concat("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
                Return strValueOfByteArray
            End Function
            ''' <summary>
            ''' For a Nothing argument, GetBytes throws, and that error is shown and rethrown as
            ''' ApplicationException like every other failure here.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)

                Catch ex As Exception
                    MsgBox(String.Concat("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_DED_SCHED.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
            End Function
        End Structure
#End Region

    End Structure
    Partial Public Structure D_PLAN_LEVEL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Retriever"
        ''' <summary>
        ''' The argument is ignored, and it exists only so the structure can have an initializing
        ''' constructor. A default-valued D_PLAN_LEVEL leaves Tag and ExtraData as Nothing, so code
        ''' that writes to ExtraData needs an instance built through this overload.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
        ''' layout. Every other value, including Nothing or an empty string, returns the HP layout
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf reads the marshaled layout of the type, so the result does not depend
                    ' on which fields of the shared instance are set.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The error text names the branch, QDBI here and MPE in the other branch, so
                    ' the message shows which layout failed to size.
                    MsgBox(String.Concat("Error in GetSizeQDBI.  Class>BENMGT and structure>D_PLAN_LEVEL.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in GetSizeQDBI.  Class>BENMGT and structure>D_PLAN_LEVEL.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
            Else
                Try
                    ' Any format name other than QDBI ends here, including a misspelled one, so
                    ' the HP width is returned without any warning.
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox(String.Concat("Error in GetSizeMPE.  Class>BENMGT and structure>D_PLAN_LEVEL.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                    Throw New ApplicationException(String.Concat("Error in GetSizeMPE.  Class>BENMGT and structure>D_PLAN_LEVEL.  ", "message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString))
                End Try
            End If
        End Function
        ''' <summary>
        ''' Tag and ExtraData are the only reference fields that the constructor initializes, and
        ''' all other string fields start as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The flag is never set in the code shown, so whatever reads or writes these fields must
        ''' keep it current.
        ''' </summary>
        Public IsDirty As Boolean
        Public BplDist As String
        Public BplPlan As String
        Public BplLevel As String
        Public BplDateStart As Date
        Public BplDateEnd As Date
        Public BplEmpeAmount As Double
        Public BplEmprAmount As Double
        Public BplEmpeAmtFlag As String
        Public BplEmprAmtFlag As String
        Public BplBuNo As String
        Public BplAllocOpt As String
        Public BplAllocExt As String
        Public BplVdNo As String
        Public BplVdType As String
        Public BplEmpeDontLoad As String
        Public BplEmprDontLoad As String
        Public BplPlanType As String
        Public BplSubjectivity As String
        Public BplMaxAmount As Double
        Public BplBalAmount As Double
        Public BplAuditDate As Date
        ''' <summary>
        ''' The audit time is held as an Integer, while the audit date is a Date, so the two are
        ''' stored and compared separately.
        ''' </summary>
        Public BplAuditTime As Integer
        Public BplAuditId As String
        Public BplBillingBasis As String
        Public BplInvCycle As String
        Public BplInvAmount As Double
        Public BplInvOverAmount As Double
        Public BplAgeLow As String
        Public BplAgeHigh As String
        Public BplMinBenefit As Integer
        Public BplMaxBenefit As Integer
        Public BplMaxBenMulti As String
        Public BplIncrement As Integer
        Public BplRfu As String
        ''' <summary>
        ''' These shared default instances serve only as arguments to Marshal.SizeOf, and their
        ''' fields are never filled.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region
    End Structure
End Class
