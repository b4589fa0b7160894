Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT
    Partial Public Structure D_PLAN_LEVEL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Parses one fixed-width record into a new D_PLAN_LEVEL. The layout is picked from
        ''' DataFormatString, and the matching private structure splits the text into raw character
        ''' fields. Each field is then turned into its typed value by a QSSHPNET call. Text fields
        ''' use HPStrToVBStr in both layouts. Dates, amounts and counts use different helpers per
        ''' layout because their widths differ.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PLAN_LEVEL
            ' The Try spans parsing and every field conversion. One bad field therefore ends the
            ' whole call with an exception, and no partly filled rtn is returned.
            Try

                ' Fields are copied into a new value, so the structure FromString is called on is
                ' left unchanged.
                Dim rtn As New D_PLAN_LEVEL(Nothing)
                ' Case and surrounding spaces are ignored, so " qdbi" also selects the QDBI
                ' layout.
                Select Case Trim(UCase(DataFormatString))

                    ' Matched after Trim and UCase: "qdbi " and " QDBI" both arrive here, while
                    ' "QDBI2" does not.
                    Case "QDBI"
                        ' The parsed record lands in the shared sQDBIInt before the fields are
                        ' copied out. QDBIStruct has no BplRfu, so rtn.BplRfu is not set in this
                        ' branch.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only the district is read with DeflateString rather than HPStrToVBStr.
                        ' Its QDBI field is 3 characters wide, where the HP one is 2.
                        rtn.BplDist = QSSHPNET.DeflateString(New String(sQDBIInt.BplDist), 2, "0", True)
                        ' Plan and level are 4 characters in both layouts and are converted the
                        ' same way. Only their offsets differ: 3 and 7 here, 2 and 6 in HPStruct.
                        rtn.BplPlan = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplPlan))
                        rtn.BplLevel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplLevel))
                        ' QDBI dates are 8 characters each, with BplDateStart at offset 11 and
                        ' BplDateEnd at 19, and go through HPUnsignedNumToVBDate. The HP branch
                        ' reads 4-character dates with COMPToVBDate instead.
                        rtn.BplDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BplDateStart))
                        rtn.BplDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BplDateEnd))
                        ' Amounts come back from the helper as a value that CType turns into
                        ' Double. With Option Strict Off this conversion is resolved at run time:
                        ' a Nothing result gives 0, and text that is not numeric throws
                        ' InvalidCastException into the Catch.
                        rtn.BplEmpeAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplEmpeAmount), 2), Double)
                        rtn.BplEmprAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplEmprAmount), 2), Double)
                        ' The block of codes from BplEmpeAmtFlag to BplSubjectivity has identical
                        ' widths in both layouts and goes through HPStrToVBStr in both branches.
                        rtn.BplEmpeAmtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplEmpeAmtFlag))
                        rtn.BplEmprAmtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplEmprAmtFlag))
                        rtn.BplBuNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplBuNo))
                        rtn.BplAllocOpt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplAllocOpt))
                        rtn.BplAllocExt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplAllocExt))
                        rtn.BplVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplVdNo))
                        rtn.BplVdType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplVdType))
                        rtn.BplEmpeDontLoad = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplEmpeDontLoad))
                        rtn.BplEmprDontLoad = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplEmprDontLoad))
                        rtn.BplPlanType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplPlanType))
                        rtn.BplSubjectivity = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplSubjectivity))
                        rtn.BplMaxAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplMaxAmount), 2), Double)
                        rtn.BplBalAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplBalAmount), 2), Double)
                        rtn.BplAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BplAuditDate))
                        ' AuditTime is 8 characters here, and 0 is passed as the second argument.
                        ' The result is converted to Integer under the same rounding and overflow
                        ' rules noted for the HP benefit fields.
                        rtn.BplAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BplAuditTime), 0), Integer)
                        rtn.BplAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplAuditId))
                        rtn.BplBillingBasis = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplBillingBasis))
                        rtn.BplInvCycle = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplInvCycle))
                        rtn.BplInvAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplInvAmount), 2), Double)
                        rtn.BplInvOverAmount = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BplInvOverAmount), 2), Double)
                        ' Age bounds stay text in both branches; they are not converted to
                        ' numbers.
                        rtn.BplAgeLow = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplAgeLow))
                        rtn.BplAgeHigh = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplAgeHigh))
                        ' The three benefit counts are 7 characters in this layout, with
                        ' BplMinBenefit at offset 127, BplMaxBenefit at 134 and BplIncrement at
                        ' 143. They are read with HPUnsignedNumToVar rather than a signed helper.
                        rtn.BplMinBenefit = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BplMinBenefit), 0), Integer)
                        rtn.BplMaxBenefit = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BplMaxBenefit), 0), Integer)
                        rtn.BplMaxBenMulti = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BplMaxBenMulti))
                        rtn.BplIncrement = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BplIncrement), 0), Integer)
                    ' Any DataFormatString other than "QDBI", including an empty one or Nothing,
                    ' takes the HP layout.
                    Case Else
                        ' HPStruct.FromString uses only its instance's type to size the read,
                        ' never its field values, so what sHPInt held before does not affect the
                        ' parse. Afterwards sHPInt keeps this record until the next HP-format call
                        ' replaces it.
                        sHPInt = sHPInt.FromString(str)
                        rtn.BplDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplDist))
                        rtn.BplPlan = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplPlan))
                        rtn.BplLevel = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplLevel))
                        ' HP dates are 4 characters wide, with BplDateStart at offset 10 and
                        ' BplDateEnd at 14, and are read with COMPToVBDate.
                        rtn.BplDateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.BplDateStart))
                        rtn.BplDateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.BplDateEnd))
                        ' Every HP amount field is 4 characters, and every one passes 5 and 2 to
                        ' COMP3ToVar. The three benefit counts below pass 7 and 0 instead.
                        rtn.BplEmpeAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplEmpeAmount), 5, 2), Double)
                        rtn.BplEmprAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplEmprAmount), 5, 2), Double)
                        rtn.BplEmpeAmtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplEmpeAmtFlag))
                        rtn.BplEmprAmtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplEmprAmtFlag))
                        rtn.BplBuNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplBuNo))
                        rtn.BplAllocOpt = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplAllocOpt))
                        rtn.BplAllocExt = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplAllocExt))
                        rtn.BplVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplVdNo))
                        rtn.BplVdType = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplVdType))
                        rtn.BplEmpeDontLoad = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplEmpeDontLoad))
                        rtn.BplEmprDontLoad = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplEmprDontLoad))
                        rtn.BplPlanType = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplPlanType))
                        rtn.BplSubjectivity = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplSubjectivity))
                        rtn.BplMaxAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplMaxAmount), 5, 2), Double)
                        rtn.BplBalAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplBalAmount), 5, 2), Double)
                        ' Audit date and time use COMPToVBDate and COMPToVar rather than
                        ' COMP3ToVar, each on a 4-character field, at offsets 54 and 58.
                        rtn.BplAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BplAuditDate))
                        rtn.BplAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.BplAuditTime), 0), Integer)
                        rtn.BplAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplAuditId))
                        rtn.BplBillingBasis = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplBillingBasis))
                        rtn.BplInvCycle = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplInvCycle))
                        ' Invoice amounts sit at offsets 70 and 74 and follow the same 5 and 2
                        ' pattern as the other HP amounts.
                        rtn.BplInvAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplInvAmount), 5, 2), Double)
                        rtn.BplInvOverAmount = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplInvOverAmount), 5, 2), Double)
                        rtn.BplAgeLow = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplAgeLow))
                        rtn.BplAgeHigh = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplAgeHigh))
                        ' CType to Integer rounds any fraction to the nearest even number and
                        ' throws OverflowException outside Integer range. That exception is
                        ' rewrapped by the Catch below.
                        rtn.BplMinBenefit = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplMinBenefit), 7, 0), Integer)
                        rtn.BplMaxBenefit = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplMaxBenefit), 7, 0), Integer)
                        rtn.BplMaxBenMulti = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplMaxBenMulti))
                        rtn.BplIncrement = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.BplIncrement), 7, 0), Integer)
                        ' BplRfu is the last 50 characters, offsets 96 to 145. A str of 96
                        ' characters or fewer is padded out, so this field holds only spaces
                        ' before conversion.
                        rtn.BplRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BplRfu))

                End Select

                ' rtn is a structure, so the caller receives its own copy.
                Return rtn

            Catch ex As Exception
                ' Every failure reaches callers as ApplicationException whatever its original
                ' type, with the original message and stack trace only in its text. The MsgBox
                ' before it blocks until the user closes it.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is never read. The text comes from this instance, through AsString with
        ''' the same DataFormatString.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' This returns a new value boxed as IMasterfileRetriever and leaves this instance
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Any failure reaches the caller as the ApplicationException that FromString throws,
            ' after its message box has been closed.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields are laid out in declaration order with no gaps, so the record is their widths end
        ''' to end: 2+4+4+4+4+4+4+1+1+... = 146 characters, with BplRfu taking the last 50. Changing
        ''' a width or moving a field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offset 0. The QDBI district is one character wider, which is why FromString reads
            ''' that one with DeflateString and passes 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplPlan As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplLevel As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplDateEnd As Char()
            ''' <summary>
            ''' BplEmpeAmount is at offset 18 and BplEmprAmount at 22, four characters each, both
            ''' read with COMP3ToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplEmpeAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplEmprAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmpeAmtFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmprAmtFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplBuNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAllocOpt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAllocExt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplVdNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplVdType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmpeDontLoad As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmprDontLoad As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplPlanType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplSubjectivity As Char()
            ''' <summary>
            ''' BplMaxAmount starts at offset 46 and BplBalAmount at 50.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplMaxAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplBalAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplBillingBasis As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplInvCycle As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplInvAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplInvOverAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAgeLow As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAgeHigh As Char()
            ''' <summary>
            ''' BplMinBenefit at offset 82 and BplMaxBenefit at 86 are 4 characters here but 7 in
            ''' QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplMinBenefit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplMaxBenefit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplMaxBenMulti As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplIncrement As Char()
            ''' <summary>
            ''' Starts at offset 96 and fills the record out to 146. Only the HP branch of
            ''' FromString reads it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend BplRfu As Char()

            ''' <summary>
            ''' This turns the record back into its 146-character form, one character per byte, in
            ''' field order.
            ''' </summary>
            Friend Function AsString() As String
                ' This covers sizing, marshaling and conversion. Any failure shows a message box
                ' and becomes an ApplicationException.
                Try
                    ' Size is 146 bytes because the Char fields marshal as single ANSI bytes, and
                    ' mybyte is sized to exactly that.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is Size - 1, which gives exactly Size elements, so
                    ' Marshal.Copy below fills the array with no slack.
                    Dim mybyte(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal memory is unmanaged, so the inner Finally frees it even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' Each Char() must have exactly its SizeConst length. An array of another
                        ' length makes StructureToPtr throw ArgumentException, which the outer
                        ' Catch rewraps.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, mybyte, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte to one character, so the result is Size
                    ' characters long, 146 for this layout.
                    Return ByteArrayToString(mybyte)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' A str shorter than Size characters (146) is padded with spaces to that width.
            ''' PtrToStructure reads that many bytes from the copy that StringToHGlobalAnsi makes,
            ''' one byte per character.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' Size comes from Me's type, so it is 146 here. A str longer than that is not
                    ' cut, but PtrToStructure reads only the first 146 bytes and ignores the rest.
                    ' A Nothing str fails at PadRight with NullReferenceException, which the Catch
                    ' rewraps.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character through the system ANSI
                    ' code page, the same mapping Chr uses in ByteArrayToString. Packed bytes
                    ' above 127 therefore depend on that page being the same at both ends.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(Size))
                    ' The result is a copy, so freeing ptr on the next line leaves the returned
                    ' record intact.
                    Dim mystruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return mystruct

                Catch ex As Exception
                    ' When this fails under the public FromString, this box appears first. The
                    ' outer Catch then shows a second box and wraps this ApplicationException's
                    ' text inside its own message.
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' The method is Shared, so it has no Me and takes the record width from the shared
            ''' sHPInt instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' SizeOf on the boxed value measures HPStruct's marshaled layout, 146,
                    ' whatever that instance's field values are.
                    Dim l As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' With no array, this returns l spaces, l being HPStruct's size (146), so the
                    ' result still has full record width.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), l)
                    End If
                    Dim sb As New Text.StringBuilder
                    ' Each byte becomes exactly one character, so the string length equals the
                    ' byte count.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b

                    ' An empty array gives an empty string, not a padded one; only Nothing is
                    ' widened to full record width.
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, two bytes per character. A
                    ' 146-character record gives 292 bytes, not the 146 that AsString reads.
                    Dim enc As New System.Text.UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
                    ' rewraps. An empty string gives an empty array.
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This layout's widths differ from HPStruct: dates, amounts and audit fields take 8
            ''' characters, the district 3 and the benefit counts 7. The widths add to 150
            ''' characters, and there is no BplRfu field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend BplDist As Char()
            ''' <summary>
            ''' BplPlan starts at offset 3, one later than in HPStruct, so every QDBI offset after
            ''' the district differs from the HP one even where the widths match.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplPlan As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplLevel As Char()
            ''' <summary>
            ''' BplDateStart and BplDateEnd sit at offsets 11 and 19, eight characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplDateEnd As Char()
            ''' <summary>
            ''' BplEmpeAmount is at offset 27 and BplEmprAmount at 35, both read with
            ''' QDBISignedNumToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplEmpeAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplEmprAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmpeAmtFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmprAmtFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplBuNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAllocOpt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAllocExt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BplVdNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplVdType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmpeDontLoad As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BplEmprDontLoad As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplPlanType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplSubjectivity As Char()
            ''' <summary>
            ''' BplMaxAmount is at offset 63 and BplBalAmount at 71.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplMaxAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplBalAmount As Char()
            ''' <summary>
            ''' Audit date, time and id run from offset 79 to 102, eight characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplBillingBasis As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplInvCycle As Char()
            ''' <summary>
            ''' BplInvAmount is at offset 107 and BplInvOverAmount at 115.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplInvAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BplInvOverAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAgeLow As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplAgeHigh As Char()
            ''' <summary>
            ''' Benefit counts are 7 characters here, against 4 in HPStruct; BplMinBenefit starts at
            ''' offset 127.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend BplMinBenefit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend BplMaxBenefit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BplMaxBenMulti As Char()
            ''' <summary>
            ''' Starts at offset 143, and its 7 characters end the record at 150.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend BplIncrement As Char()

        End Structure
    End Structure

End Class
