Option Strict Off
Option Explicit On

Imports QSSNETBase.DateUtils
Imports QSSNETBase.ByteArrayUtils
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_ABT_INDICES
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width layout of one index record, read and written in declaration order. The
        ''' widths total 253: 3+2+2 for the leading fields, ten 2-wide index slots, ten 2-wide flag
        ''' slots, ninety 2-wide additional index slots, three 8-wide audit fields and a final
        ''' 2-wide field. The slot counts of 10, 10 and 90 equal the element counts of AbiIndices,
        ''' AbiAddlIndFlag and AbiAddlIndices after New(dummy) runs. Moving, adding or resizing any
        ''' field shifts every later offset and changes the size Marshal.SizeOf reports for this
        ''' layout.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets count from 0. AbiDiNo takes positions 0-2, AbiLeaveGroup takes 3-4 and
            ''' AbiArNo takes 5-6.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AbiDiNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiLeaveGroup As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiArNo As Char()

            ''' <summary>
            ''' AbiIndices_n starts at 7 + 2*(n-1), so AbiIndices_1 is at 7-8 and AbiIndices_10 is
            ''' at 25-26.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_5 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_6 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_7 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_8 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_9 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_10 As Char()

            ''' <summary>
            ''' The flag slots follow at 27 + 2*(n-1), so AbiAddlIndFlag_10 ends at position 46.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_5 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_6 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_7 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_8 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_9 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_10 As Char()


            ''' <summary>
            ''' The ninety additional slots start at 47 + 2*(n-1). For n = 90 that is 225, so
            ''' AbiAddlIndices_90 fills positions 225-226.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_5 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_6 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_7 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_8 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_9 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_10 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_11 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_12 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_13 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_14 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_15 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_16 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_17 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_18 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_19 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_20 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_21 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_22 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_23 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_24 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_25 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_26 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_27 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_28 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_29 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_30 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_31 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_32 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_33 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_34 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_35 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_36 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_37 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_38 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_39 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_40 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_41 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_42 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_43 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_44 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_45 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_46 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_47 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_48 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_49 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_50 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_51 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_52 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_53 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_54 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_55 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_56 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_57 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_58 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_59 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_60 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_61 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_62 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_63 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_64 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_65 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_66 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_67 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_68 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_69 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_70 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_71 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_72 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_73 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_74 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_75 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_76 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_77 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_78 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_79 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_80 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_81 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_82 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_83 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_84 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_85 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_86 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_87 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_88 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_89 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_90 As Char()

            ''' <summary>
            ''' The three 8-wide fields sit at 227-234, 235-242 and 243-250, whatever type the
            ''' matching public member has.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AbiAuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AbiAuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AbiAuditTime As Char()

            ''' <summary>
            ''' This is the last field, at positions 251-252. Anything added after it makes the
            ''' record longer than 253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiDockRateSource As Char()

            ''' <summary>
            ''' Returns the record as text, one character per marshalled byte, in layout order. The
            ''' structure is written into unmanaged memory and copied into a managed byte array of
            ''' the same size. The Finally block releases that memory whether or not the copy
            ''' succeeds.
            ''' </summary>
            Friend Function AsString() As String
                Dim outstr As String
                Try
                    ' The size comes from the type's layout, 253, and not from the contents of the
                    ' instance's arrays.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim pstr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        ' The copy must run before the Finally frees the buffer. After that, only
                        ' the managed array holds the bytes.
                        Marshal.StructureToPtr(Me, pstr, True)
                        Marshal.Copy(pstr, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(pstr)
                    End Try
                    ' The text is built from the managed copy, so it does not depend on the buffer
                    ' that was freed.
                    outstr = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' This line runs only when the Try completed, because the Catch always throws, so
                ' outstr has been assigned.
                Return outstr
            End Function

            ''' <summary>
            ''' Builds a new record from text laid out as AsString produces it. The instance it is
            ''' called on gives only its size and type, and its own fields are left unchanged. A
            ''' string shorter than the record is padded with spaces. For example, a 200-character
            ''' string fills positions 0-199: AbiAddlIndices_77 gets one real character and one
            ''' space, and every field from AbiAddlIndices_78 onward is all spaces. Characters
            ''' beyond the record length are never read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retrec As QDBIStruct
                Try
                    ' The size is taken from the layout, so this can run on a default instance
                    ' whose arrays are Nothing.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page. This matches the one-byte-per-character layout that PtrToStructure
                    ' reads back.
                    Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure creates fresh arrays for the fields, so the result does not
                    ' point into the buffer freed on the next line.
                    retrec = CType(Marshal.PtrToStructure(pstr, [GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(pstr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retrec
            End Function

            ''' <summary>
            ''' Chr turns each byte into exactly one character, so the result is as long as the
            ''' array. AsString passes an array of exactly the record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This length is needed only when no array is given. sQDBIInt is a structure,
                    ' so it exists without New, and SizeOf takes the size from its type.
                    Dim strLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Option Strict Off lets the one-character string stand for a Char. The
                        ' result is a blank record of full width, 253 spaces, instead of an empty
                        ' string.
                        Return New [String](Space(1), strLen)
                    End If
                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each bt As Byte In byteArray
                        builder.Append(Chr(bt))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so the array is twice the string length.
            ''' It does not match the one-byte-per-character form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure M_ABT_LV_GROUP
        Implements TELTANORNetBase.IMasterfileRetriever
        ' Define the Leave Group Master File
        Public Tag As Object
        ''' <summary>
        ''' ExtraData, Tag and every array stay Nothing unless the structure is made through
        ''' New(dummy). A plain declaration of this structure leaves them unset.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public LvgDiNo As String

        Public LvgCode As String

        Public LvgName As String

        Public LvgAbbrName As String

        Public LvgHrsPerDay As Double
        Public LvgHrsDysFlag As String

        ''' <summary>
        ''' ArraySize gives an upper bound, not a count. This array and each other ArraySize(9)
        ''' array hold 10 elements, indexed 0-9.
        ''' </summary>
        <ArraySize(9)> Public LvgBucketName() As String

        <ArraySize(9)> Public LvgAbbrBcktName() As String

        ''' <summary>
        ''' LvgSyFrom, LvgSyTo and LvgSyCode all have bound 11, so each has 12 elements and any
        ''' index from 0 to 11 is valid in all three.
        ''' </summary>
        <ArraySize(11)> Public LvgSyFrom() As Integer

        <ArraySize(11)> Public LvgSyTo() As Integer

        <ArraySize(11)> Public LvgSyCode() As String

        <ArraySize(9)> Public LvgPaystubMap() As Integer

        Public LvgPayRate As Double

        ''' <summary>
        ''' These four arrays and LvgRcOvr share bound 9, so one index from 0 to 9 is valid across
        ''' all five.
        ''' </summary>
        <ArraySize(9)> Public LvgRcAcr() As String
        <ArraySize(9)> Public LvgRcRes() As String
        <ArraySize(9)> Public LvgRcBal() As String
        <ArraySize(9)> Public LvgNegativeFlag() As String


        Public LvgAuditId As String

        Public LvgAuditDate As Date

        Public LvgAuditTime As Integer
        Public LvgAutoDockFlag As String


        Public LvgRfu As String
        <ArraySize(9)> Public LvgRcOvr() As String

        ''' <summary>
        ''' Because these are structures, the shared fields hold default instances without New. In
        ''' M_ABT_INDICES the matching fields are created with New.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' The argument is never read. It exists because a structure cannot declare a parameterless
        ''' constructor. This constructor is the only code shown here that creates Tag, ExtraData
        ''' and the arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
            ' Each ReDim uses the same upper bound as its field's ArraySize attribute. Changing
            ' one without the other gives an array whose length differs from what the attribute
            ' states.
            ReDim LvgBucketName(9)
            ReDim LvgAbbrBcktName(9)
            ' Bound 11 gives 12 elements, two more than the arrays with bound 9.
            ReDim LvgSyFrom(11)
            ReDim LvgSyTo(11)
            ReDim LvgSyCode(11)
            ReDim LvgPaystubMap(9)

            ReDim LvgRcAcr(9)
            ReDim LvgRcRes(9)
            ReDim LvgRcBal(9)
            ReDim LvgNegativeFlag(9)

            ' LvgRcOvr is declared after the audit fields, but it is sized with the same bound 9
            ' as the other LvgRc arrays.
            ReDim LvgRcOvr(9)

        End Sub

    End Structure


End Class
