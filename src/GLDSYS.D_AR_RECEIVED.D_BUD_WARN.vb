' Converts fixed-width text records to and from two byte layouts, and reports the record length
' for each layout. The two nested layouts are 166 and 215 bytes wide. Each lists its fields in
' order with fixed character counts, so field order and SizeConst values set every byte offset.
' AsString marshals a layout into unmanaged memory and turns each byte into one character.
' FromString pads a string to the record width and marshals it back into a new layout value.
' D_BUD_WARN holds decoded values in 24-entry arrays and picks between the two widths by a format
' name. Each conversion and size method shows a message box on failure and then throws an
' ApplicationException.
Option Strict Off
Imports System
Imports LorroZo.QSSNETBase
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS
#Region "Public block for GLDSYS structures"


        Partial Public Structure D_AR_RECEIVED
            Implements IMasterfileRetriever


''' <summary>
''' Record layout 166 bytes wide. The structure's default sequential layout and ANSI character
''' marshalling turn each Char into one byte, so offsets follow from the widths in order. For
''' example, Desc starts at 2+2+6+2+2+4+4 = 22, and AuditTime ends at 166. Reordering or resizing
''' any field shifts every later offset.
''' </summary>
Private Structure HPStruct

                ''' <summary>
                ''' RefDist, RefYear, No, DiNo and YrNo fill the first 14 bytes, offsets 0 to 13.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=2)>
                Friend RefDist() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=2)>
                Friend RefYear() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=6)>
                Friend No() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=2)>
                Friend DiNo() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=2)>
                Friend YrNo() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend DateStamp() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend DateEnt() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=30)>
                Friend Desc() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=40)>
                Friend Acctclass() As Char

                ''' <summary>
                ''' Amount, GlOb, ReconAmount and ReconOb are 8 characters each, at offsets 92, 100,
                ''' 108 and 116. They are kept as raw characters and are not parsed in this
                ''' structure.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend Amount() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend GlOb() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend ReconAmount() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend ReconOb() As Char

                ''' <summary>
                ''' Kind and the three flags after it are one character each, at offsets 124 to 127.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend Kind() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend PostType() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend UseXrGlObFlag() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend DebitObjtFlag() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend DebitObjt() As Char

                ''' <summary>
                ''' Twelve characters at offset 136 keep Deposit at offset 148 and the audit fields
                ''' at 154, 158 and 162.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=12)>
                Friend Filler() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=6)>
                Friend Deposit() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend AuditDate() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend AuditId() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend AuditTime() As Char


                ''' <summary>
                ''' Marshals this value into a newly allocated unmanaged block of Marshal.SizeOf(Me)
                ''' bytes. It copies that block into a managed byte array and converts the array to
                ''' text with one character per byte, so the result has 166 characters. The Finally
                ''' frees the block even when the copy fails.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        Dim len As Integer = Marshal.SizeOf(Me)
                        Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                        Try
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, arr, 0, len)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try
                        ' Each byte goes through Chr, so bytes 0 to 127 keep their code and higher
                        ' bytes are mapped through the current ANSI code page.
                        Return ByteArrayToString(arr)
                    Catch ex As Exception
                        ' The dialog is modal, so the calling thread waits for the user before the
                        ' exception is raised. The new ApplicationException carries only the text
                        ' of the original message and stack trace, not the original exception
                        ' object.
                        MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Builds and returns a new HPStruct from text. The value it is called on supplies
                ''' only its size and type and is not changed, so callers must use the returned
                ''' value. A string longer than the record is passed on unchanged, and only its
                ''' first 166 bytes are read. Nothing is passed on without padding.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As HPStruct
                    Try
                        Dim len As Integer = Marshal.SizeOf(Me)
                        ' The string is converted with the system ANSI code page and gets a
                        ' terminating zero byte. PtrToStructure then reads Marshal.SizeOf(Me)
                        ' bytes from that buffer, so a shorter str is first padded with spaces
                        ' to a full record: 166 or 215 characters.
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                        ' PtrToStructure with Me.GetType returns a boxed HPStruct whose arrays
                        ' hold copies of the buffer bytes, and DirectCast unboxes it.
                        Dim strct As HPStruct = DirectCast(
                            Marshal.PtrToStructure(ptr, Me.GetType),
                            HPStruct)
                        ' The buffer can be released here because the fields have already been
                        ' copied into the managed value returned next.
                        Marshal.FreeHGlobal(ptr)
                        Return strct
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' Appends Chr(b) for each byte in order, so a 166-byte array yields a
                ''' 166-character string. For a Nothing array it returns spaces as long as the
                ''' marshalled size of sHPInt, which is 166, giving a full blank record.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                    Try
                        Dim byteSize As Integer = Marshal.SizeOf(sHPInt)
                        If byteArray Is Nothing Then
                            Return New String(CChar(Space(1)), byteSize)
                        End If
                        Dim str As String = ""
                        For Each b As Byte In byteArray
                            str = str & Chr(b).ToString
                        Next
                        Return str
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' UnicodeEncoding gives UTF-16 little-endian bytes, two per character. Its output
                ''' is therefore twice the string length and does not follow the
                ''' one-byte-per-character form that AsString and FromString use.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim encoding As New System.Text.UnicodeEncoding
                        Return encoding.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function
            End Structure

''' <summary>
''' Wider 215-byte layout of the same kind of record. RefYear, the date, amount and audit fields are
''' wider, DiNo and YrNo are absent, and a 4-character SeqNo closes the record. Offsets again follow
''' from the widths in order, for example Desc starts at 3+4+6+8+8 = 29.
''' </summary>
Private Structure QDBIStruct

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=3)>
                Friend RefDist() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend RefYear() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=6)>
                Friend No() As Char

                ''' <summary>
                ''' DateStamp and DateEnt take 8 characters each here, against 4 in HPStruct, at
                ''' offsets 13 and 21.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend DateStamp() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend DateEnt() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=30)>
                Friend Desc() As Char

                ''' <summary>
                ''' 50 characters here against 40 in HPStruct, which moves Amount to offset 109.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=50)>
                Friend Acctclass() As Char

                ''' <summary>
                ''' Amount and ReconAmount take 16 characters here, twice the HPStruct width, while
                ''' GlOb and ReconOb stay at 8.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=16)>
                Friend Amount() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend GlOb() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=16)>
                Friend ReconAmount() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend ReconOb() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend Kind() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend PostType() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend UseXrGlObFlag() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=1)>
                Friend DebitObjtFlag() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend DebitObjt() As Char

                ''' <summary>
                ''' Filler sits at offset 169, so Deposit starts at 181 and the three 8-character
                ''' audit fields at 187, 195 and 203.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=12)>
                Friend Filler() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=6)>
                Friend Deposit() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend AuditDate() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend AuditId() As Char

                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=8)>
                Friend AuditTime() As Char

                ''' <summary>
                ''' Has no counterpart in HPStruct and occupies the last 4 bytes, offsets 211 to
                ''' 214.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray,
                           SizeConst:=4)>
                Friend SeqNo() As Char

                ''' <summary>
                ''' Same conversion as HPStruct.AsString, but over 215 bytes, so the string returned
                ''' has 215 characters.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        Dim len As Integer = Marshal.SizeOf(Me)
                        Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                        Try
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, arr, 0, len)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try
                        Return ByteArrayToString(arr)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Returns a new QDBIStruct read from the first 215 bytes of the padded ANSI buffer
                ''' and leaves the receiver unchanged. A shorter string is padded with spaces to 215
                ''' characters first.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As QDBIStruct
                    Try
                        Dim len As Integer = Marshal.SizeOf(Me)
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                        Dim strct As QDBIStruct = DirectCast(
                            Marshal.PtrToStructure(ptr, Me.GetType),
                            QDBIStruct)
                        ' Freed after PtrToStructure has copied the bytes into the managed value.
                        Marshal.FreeHGlobal(ptr)
                        Return strct
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' For a Nothing array this returns 215 spaces, the marshalled size of sQDBIInt,
                ''' which matches this layout's width.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                    Try
                        Dim byteSize As Integer = Marshal.SizeOf(sQDBIInt)
                        If byteArray Is Nothing Then
                            Return New String(CChar(Space(1)), byteSize)
                        End If
                        Dim str As String = ""
                        For Each b As Byte In byteArray
                            str = str & Chr(b).ToString
                        Next
                        Return str
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' Same UTF-16 encoding as in HPStruct, so a 215-character string becomes 430
                ''' bytes.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim encoding As New System.Text.UnicodeEncoding
                        Return encoding.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_RECEIVED.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function
            End Structure

        End Structure


        Partial Public Structure D_BUD_WARN
            Implements IMasterfileRetriever

            ''' <summary>
            ''' Tag and ExtraData are created only by the constructor. A value declared without
            ''' calling New(String) leaves both as Nothing.
            ''' </summary>
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            ''' <summary>
            ''' Starts False, since the constructor does not set it and nothing in this structure
            ''' changes it.
            ''' </summary>
            Public IsDirty As Boolean


            ''' <summary>
            ''' The trailing PIC comments give the source field formats: X(08) is 8 characters and
            ''' X(02) is 2.
            ''' </summary>
            Public DiNo As String '   PIC X(08).       
            ''' <summary>
            ''' The source describes an 8-digit packed-decimal number, and this field holds it as a
            ''' Date.
            ''' </summary>
            Public EffThruDate As Date '   PIC 9(08) COMP-3.
            Public SeqNo As String '   PIC X(02).       
            ''' <summary>
            ''' OCCURS 24 TIMES maps to upper bound 23. The constructor's ReDim (23) creates indices
            ''' 0 to 23, which is 24 entries, and the ArraySize value carries the same bound.
            ''' </summary>
            <ArraySize(23)> Public BegObNo() As String '  PIC X(08)      OCCURS 24 TIMES
            <ArraySize(23)> Public EndObNo() As String '  PIC X(08)      OCCURS 24 TIMES
            ''' <summary>
            ''' 9(9)V99 means nine integer digits and two implied decimals, up to 999999999.99. Here
            ''' it is held as a Double, so a value such as 0.10 is stored as the nearest binary
            ''' fraction.
            ''' </summary>
            <ArraySize(23)> Public WarnLvl1() As Double '  PIC 9(9)V99 COMP-3 OCCURS 24 TIMES
            <ArraySize(23)> Public WarnLvl2() As Double '  PIC 9(9)V99 COMP-3 OCCURS 24 TIMES
            <ArraySize(23)> Public WarnLvl3() As Double '  PIC 9(9)V99 COMP-3 OCCURS 24 TIMES

            ''' <summary>
            ''' Shared default instances passed only to Marshal.SizeOf, whose result depends on the
            ''' layout type and not on field values, so their fields are never filled in.
            ''' </summary>
            Private Shared sHPInt As HPStruct
            Private Shared sQDBIInt As QDBIStruct

            ''' <summary>
            ''' VB structures cannot declare a parameterless instance constructor, so this one takes
            ''' a string and ignores it. Calling it is the only way shown to allocate the arrays and
            ''' the dictionary.
            ''' </summary>
            Public Sub New(dummy As String)

                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
                ' Each ReDim with upper bound 23 yields 24 elements, Nothing in the String arrays
                ' and 0 in the Double arrays.
                ReDim BegObNo(23)
                ReDim EndObNo(23)
                ReDim WarnLvl1(23)
                ReDim WarnLvl2(23)
                ReDim WarnLvl3(23)


            End Sub

            ''' <summary>Retrieves record length.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' The name is trimmed and upper-cased, and then only "QDBI" selects the
                ' 215-byte layout. Any other value, including Nothing, returns the 166-byte
                ' HP size.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' Marshal.SizeOf(sQDBIInt) is 215, the sum of the QDBIStruct field widths.
                    Try
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        ' The GetSizeQDBI and GetSizeMPE labels in these messages tell which
                        ' branch failed.
                        MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_BUD_WARN.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_BUD_WARN.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Marshal.SizeOf(sHPInt) is 166, the sum of the HPStruct field widths.
                        Return Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_BUD_WARN.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_BUD_WARN.  " &
                               "message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If
            End Function

        End Structure

#End Region

    End Class
