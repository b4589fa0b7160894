' Converts one payroll record between a managed structure of strings, dates and an integer and a
' fixed-width text image in the HP layout, for callers that use the IMasterfileRetriever
' interface. Writing takes Me's fields through the QSSHPNET helpers into the shared HPStruct
' instance, marshals that instance to unmanaged memory and turns each byte into one character.
' Reading runs the reverse: it parses the text into the same shared instance, then copies its
' slots into a new structure. Because both directions pass through that one shared instance, each
' call overwrites whatever the previous call left there. Each method that takes a format name
' trims and uppercases it, and only the HP branch serializes or parses. Errors raised inside the
' Try blocks are shown in a message box and then rethrown as ApplicationException with the message
' and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY
Partial Public Structure XPI_D_BELRERA_RET_HDR : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    Public Tag As Object
    ''' <summary>
    ''' Only the String constructor creates this dictionary, and FromString reaches that
    ''' constructor. No method here reads or writes its entries.
    ''' </summary>
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' No method here sets this flag, so FromString always returns it as False.
    ''' </summary>
    Public IsDirty As Boolean

    ''' <summary>
    ''' These five key-like text fields serialize to 2, 2, 2, 2 and 4 characters, at offsets 0, 2,
    ''' 4, 6 and 8 of the HP image.
    ''' </summary>
    Public PilhDist As String
    Public PilhYear As String
    Public PilhDiNo As String
    Public PilhYrNo As String
    Public PilhIdNo As String
    ''' <summary>
    ''' Date fields have no Nothing check because Date is a value type. An unset date still holds
    ''' Date.MinValue and is passed to VBDateToCOMP as is.
    ''' </summary>
    Public PilhDatePaid As Date
    Public PilhPayName As String
    Public PilhProcessedDate As Date
    Public PilhProcessedId As String
    ''' <summary>
    ''' Serialized as 50 characters, the widest slot, covering offsets 30 through 79.
    ''' </summary>
    Public PilhRfu As String
    Public PilhAuditId As String
    Public PilhAuditDate As Date
    ''' <summary>
    ''' Written with VarToCOMP(value, 8, 0) into a 4-character slot, and read back with
    ''' COMPToVar(text, 0) followed by a conversion to Integer.
    ''' </summary>
    Public PilhAuditTime As Integer

    ''' <summary>
    ''' One instance is shared by every record and every call: AsString fills it before marshaling,
    ''' FromString replaces it with the parsed image, and GetSize measures it.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    ''' <summary>
    ''' In this file, this instance is used only to measure the size in the QDBI branch of GetSize.
    ''' </summary>
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' A structure cannot declare a parameterless constructor, so the unused String argument is a
    ''' way to create Tag and ExtraData. A value made with Dim or New and no argument leaves both as
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object()
        ExtraData = New Dictionary(Of String, Object)()
    End Sub
    ''' <summary>
    ''' Trims and uppercases DataFormatString before comparing it, as AsString and FromString do.
    ''' Any value that is not then "QDBI" returns the HP record size of 92.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        'Size array for packed structure
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            'Quick DBI.
            Try
                ' Measures the marshaled size of QDBIStruct, which declares a single String field.
                Return Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                ' The dialog is shown before the rethrow, so a caller that catches the
                ' ApplicationException still sees the message box first.
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        Else
            'Assume it is one of HP structures.
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End If
    End Function

    'Actually serialize this structure into a string.
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim formatToUseToInterpret As String
        ' The comparison ignores case and surrounding spaces, so " qdbi " also selects the QDBI
        ' branch.
        formatToUseToInterpret = Trim(UCase(DataFormatString))
        ' This throw sits outside the Try, so it reaches the caller directly with no message box.
        ' In FromString the same throw is caught and rewrapped instead.
        If formatToUseToInterpret = "QDBI" Then
            'Really should never happen.
            Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
        Else
            'Assume it is one of HP structures.
            Try
                With sHPInt
                    ' Nothing becomes spaces of the slot width, and other values are right-padded,
                    ' e.g. "7" becomes "7 " for a 2-character slot. PadRight never shortens, so a
                    ' longer value reaches VBStrToHPStr at full length along with the width
                    ' argument.
                    If Me.PilhDist IsNot Nothing Then
                        .PilhDist = CType(VBStrToHPStr(Me.PilhDist.PadRight(2), 2), Char())
                    Else
                        .PilhDist = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.PilhYear IsNot Nothing Then
                        .PilhYear = CType(VBStrToHPStr(Me.PilhYear.PadRight(2), 2), Char())
                    Else
                        .PilhYear = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.PilhDiNo IsNot Nothing Then
                        .PilhDiNo = CType(VBStrToHPStr(Me.PilhDiNo.PadRight(2), 2), Char())
                    Else
                        .PilhDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.PilhYrNo IsNot Nothing Then
                        .PilhYrNo = CType(VBStrToHPStr(Me.PilhYrNo.PadRight(2), 2), Char())
                    Else
                        .PilhYrNo = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.PilhIdNo IsNot Nothing Then
                        ' The ID number fills the 4-character slot at offsets 8 through 11.
                        .PilhIdNo = CType(VBStrToHPStr(Me.PilhIdNo.PadRight(4), 4), Char())
                    Else
                        .PilhIdNo = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If
                    .PilhDatePaid = CType(VBDateToCOMP(Me.PilhDatePaid), Char())
                    If Me.PilhPayName IsNot Nothing Then
                        ' The pay name fills 6 characters at offsets 16 through 21.
                        .PilhPayName = CType(VBStrToHPStr(Me.PilhPayName.PadRight(6), 6), Char())
                    Else
                        .PilhPayName = CType(VBStrToHPStr(Space(6), 6), Char())
                    End If
                    .PilhProcessedDate = CType(VBDateToCOMP(Me.PilhProcessedDate), Char())
                    If Me.PilhProcessedId IsNot Nothing Then
                        .PilhProcessedId = CType(VBStrToHPStr(Me.PilhProcessedId.PadRight(4), 4), Char())
                    Else
                        .PilhProcessedId = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If
                    If Me.PilhRfu IsNot Nothing Then
                        .PilhRfu = CType(VBStrToHPStr(Me.PilhRfu.PadRight(50), 50), Char())
                    Else
                        .PilhRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                    End If
                    If Me.PilhAuditId IsNot Nothing Then
                        .PilhAuditId = CType(VBStrToHPStr(Me.PilhAuditId.PadRight(4), 4), Char())
                    Else
                        .PilhAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If
                    .PilhAuditDate = CType(VBDateToCOMP(Me.PilhAuditDate), Char())
                    ' The audit time closes the image at offsets 88 through 91.
                    .PilhAuditTime = CType(VarToCOMP(Me.PilhAuditTime, 8, 0), Char())
                    ' Assigning to the function name sets the return value. The text is taken from
                    ' the shared structure, so every field above must be written first.
                    AsString = sHPInt.AsString()
                End With
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End If
    End Function

    'Actually deserialize a string into a structure.
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_HDR
        Try
            Dim formatToUseToInterpret As String
            ' Built through the String constructor so Tag and ExtraData are non-null in the
            ' returned value.
            Dim ret As New XPI_D_BELRERA_RET_HDR(Nothing)
            formatToUseToInterpret = Trim(UCase(DataFormatString))
            ' This throw is inside the Try, so the caller gets the catch block's
            ' ApplicationException wrapping this message, after a message box.
            If formatToUseToInterpret = "QDBI" Then
                'Really should never happen.
                Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            Else
                'Assume it is one of HP structures.
                sHPInt = CType(sHPInt.FromString(str), HPStruct)
                ' Each slot's Char array is turned back into a String and passed to the matching
                ' QSSHPNET helper, mirroring AsString field by field.
                ret.PilhDist = CType(HPStrToVBStr(New String(sHPInt.PilhDist)), String)
                ret.PilhYear = CType(HPStrToVBStr(New String(sHPInt.PilhYear)), String)
                ret.PilhDiNo = CType(HPStrToVBStr(New String(sHPInt.PilhDiNo)), String)
                ret.PilhYrNo = CType(HPStrToVBStr(New String(sHPInt.PilhYrNo)), String)
                ret.PilhIdNo = CType(HPStrToVBStr(New String(sHPInt.PilhIdNo)), String)
                ret.PilhDatePaid = CType(COMPToVBDate(New String(sHPInt.PilhDatePaid)), Date)
                ret.PilhPayName = CType(HPStrToVBStr(New String(sHPInt.PilhPayName)), String)
                ret.PilhProcessedDate = CType(COMPToVBDate(New String(sHPInt.PilhProcessedDate)), Date)
                ret.PilhProcessedId = CType(HPStrToVBStr(New String(sHPInt.PilhProcessedId)), String)
                ret.PilhRfu = CType(HPStrToVBStr(New String(sHPInt.PilhRfu)), String)
                ret.PilhAuditId = CType(HPStrToVBStr(New String(sHPInt.PilhAuditId)), String)
                ret.PilhAuditDate = CType(COMPToVBDate(New String(sHPInt.PilhAuditDate)), Date)
                ' CType converts COMPToVar's result to Integer. A value outside the Integer range
                ' raises an overflow, which the catch below rewraps.
                ret.PilhAuditTime = CType(COMPToVar(New String(sHPInt.PilhAuditTime), 0), Integer)

                FromString = ret
            End If
        Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
    End Function

    ''' <summary>
    ''' The obj argument is not used; the result is always this instance's own fields serialized.
    ''' </summary>
    Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return AsString(DataFormatString)
    End Function
    ''' <summary>
    ''' Returns a new structure parsed from str. This instance is unchanged apart from the shared
    ''' sHPInt.
    ''' </summary>
    Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return FromString(str, DataFormatString)
    End Function


    'MPE structure for XPI_D_BELRERA_RET_HDR.
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure HPStruct
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilhDist() As Char 'DIVISION
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilhYear() As Char 'YEAR
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilhDiNo() As Char 'DIVISION NUMBER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilhYrNo() As Char 'YEAR NUMBER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhIdNo() As Char 'ID NUMBER
        ''' <summary>
        ''' The date and time slots are 4 characters each and hold whatever the COMP helpers
        ''' produce.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhDatePaid() As Char 'DATE PAID DATE PAID
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PilhPayName() As Char 'PAYROLL CHECK
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhProcessedDate() As Char 'PROCESSED DATE
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhProcessedId() As Char 'PROCESSED PERSON ID
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PilhRfu() As Char 'RESERVED FOR UPDATE
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhAuditId() As Char 'MOST RECENT AUDIT REPORT
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhAuditDate() As Char 'AUDIT DATE
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilhAuditTime() As Char 'AUDIT TIME


        Friend Function AsString() As String
            Try

                Dim d As Integer

                ' One size drives the byte array, the unmanaged buffer and the copy, so all three
                ' line up exactly.
                d = Marshal.SizeOf(Me)
                Dim ar(Marshal.SizeOf(Me) - 1) As Byte

                Dim pnt As IntPtr = Marshal.AllocHGlobal(d)
                Try
                    ' Writes each Char array into the buffer as one-byte characters, in
                    ' declaration order.
                    Marshal.StructureToPtr(Me, pnt, True)
                    Marshal.Copy(pnt, ar, 0, d)
                Finally
                    ' Freed in Finally so the buffer is released even when StructureToPtr or Copy
                    ' throws.
                    Marshal.FreeHGlobal(pnt)
                End Try

                Return ByteArrayToString(ar)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Friend Function FromString(ByVal str As String) As HPStruct
            Try

                Dim d As Integer = Marshal.SizeOf(Me)
                ' The ANSI copy gives PtrToStructure one byte per Char, matching AsString's
                ' layout. A string longer than SizeOf(Me) is not cut, and only its first bytes are
                ' read.
                Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(d)))
                ' Produces a new HPStruct whose arrays each have their SizeConst length, read from
                ' consecutive offsets.
                Dim ret As HPStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType()), HPStruct)
                Marshal.FreeHGlobal(pnt)

                FromString = ret
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim len As Integer

                ' len is used only when byteArray is Nothing, to return a blank string as wide as
                ' the whole record.
                len = Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    Return New String(CChar(Space(1)), len)
                End If

                Dim str As String = ""
                ' Chr turns each byte into one character, so the output is as long as the array,
                ' e.g. 92 characters for a full record.
                For Each b As Byte In byteArray
                    str &= Chr(b).ToString()
                Next

                Return str
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                ' UnicodeEncoding writes two bytes per character, e.g. "AB" gives 4 bytes, unlike
                ' the one-byte ANSI marshaling used elsewhere in this structure.
                Dim enc As Encoding = New System.Text.UnicodeEncoding()
                Return enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
    End Structure

    'Quick DBI Structure
    Partial Private Structure QDBIStruct
        ''' <summary>
        ''' The only field, so this structure's marshaled size depends on how a String field is
        ''' marshaled, not on its value.
        ''' </summary>
        Private Dummy As String
        Friend Function AsString() As String
            Try

                Dim d As Integer

                ' Follows the same buffer round trip as HPStruct.AsString: marshal into unmanaged
                ' memory, copy out the bytes, then convert each byte to a character.
                d = Marshal.SizeOf(Me)
                Dim ar(Marshal.SizeOf(Me) - 1) As Byte

                Dim pnt As IntPtr = Marshal.AllocHGlobal(d)
                Try
                    Marshal.StructureToPtr(Me, pnt, True)
                    Marshal.Copy(pnt, ar, 0, d)
                Finally
                    Marshal.FreeHGlobal(pnt)
                End Try

                Return ByteArrayToString(ar)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
    End Structure
End Structure
End Class
