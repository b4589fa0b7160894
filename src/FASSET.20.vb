' Turns one fixed-width text record for an inventory item into a D_INVENTORY value, choosing
' between two character layouts by a format name. StringToObject passes the text to FromString.
' FromString parses it with the QDBI layout when the format is "QDBI" and with the HP layout
' otherwise, then converts each raw field into the structure's typed fields through QSSHPNET
' helpers. The layouts are nested structures whose field order and SizeConst widths fix each
' field's offset. Their AsString and FromString copy the structure to and from unmanaged memory at
' one byte per character. Methods with their own error handling show a message box and then throw
' an ApplicationException that carries the original message and stack trace as text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

    Partial Public Structure D_INVENTORY
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds a fresh record from str rather than filling this instance, so the caller must use
        ''' the returned value. The raw text is first parsed into a layout structure, and each raw
        ''' field is then converted one by one.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_INVENTORY
            Try
                ' Starts from a default D_INVENTORY, so any field a branch does not assign keeps
                ' its default value.
                Dim D As D_INVENTORY = New D_INVENTORY()
                ' Matching ignores case and surrounding spaces, so " qdbi " selects the QDBI
                ' layout. Any other text, including an empty or absent format (Trim gives "" for
                ' Nothing), falls to the HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in sQDBIInt, and every assignment below
                        ' reads from it, so this call must come first.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Here RefDi comes from a three-character field and goes through
                        ' DeflateString instead of HPStrToVBStr as in the HP branch.
                        D.RefDi = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        D.IdNo = QSSHPNET.HPStrToVBStr(sQDBIInt.IdNo)
                        D.DiNo = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        D.DiSet = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        D.InvSet = QSSHPNET.HPStrToVBStr(sQDBIInt.InvSet)
                        D.BcNum = QSSHPNET.HPStrToVBStr(sQDBIInt.BcNum)
                        D.DataTag = QSSHPNET.HPStrToVBStr(sQDBIInt.DataTag)
                        D.BcLocn = QSSHPNET.HPStrToVBStr(sQDBIInt.BcLocn)
                        D.SiNo = QSSHPNET.HPStrToVBStr(sQDBIInt.SiNo)
                        D.Department = QSSHPNET.HPStrToVBStr(sQDBIInt.Department)
                        D.Building = QSSHPNET.HPStrToVBStr(sQDBIInt.Building)
                        D.Floor = QSSHPNET.HPStrToVBStr(sQDBIInt.Floor)
                        D.Room = QSSHPNET.HPStrToVBStr(sQDBIInt.Room)
                        D.LocDescriptor = QSSHPNET.HPStrToVBStr(sQDBIInt.LocDescriptor)
                        D.AssDescriptor = QSSHPNET.HPStrToVBStr(sQDBIInt.AssDescriptor)
                        D.DispReason = QSSHPNET.HPStrToVBStr(sQDBIInt.DispReason)
                        ' In this layout the date fields are eight characters wide and go through
                        ' HPUnsignedNumToVBDate. The HP branch instead passes four-character
                        ' fields to COMPToVBDate.
                        D.DispDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DispDate)
                        D.XfrDi = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        D.XfrSet = QSSHPNET.HPStrToVBStr(sQDBIInt.XfrSet)
                        D.CreateDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.CreateDate)
                        ' Time fields in this branch use HPUnsignedNumToVar with a second argument
                        ' of 0. The HP branch uses COMPToVar with the same argument.
                        D.CreateTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.CreateTime, 0)
                        D.CreateAudit = QSSHPNET.HPStrToVBStr(sQDBIInt.CreateAudit)
                        D.CreateMode = QSSHPNET.HPStrToVBStr(sQDBIInt.CreateMode)
                        D.LastChgDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.LastChgDate)
                        D.LastChgTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LastChgTime, 0)
                        D.LastChgAudit = QSSHPNET.HPStrToVBStr(sQDBIInt.LastChgAudit)
                        D.LastBcFileName = QSSHPNET.HPStrToVBStr(sQDBIInt.LastBcFileName)
                        D.LastBcFileDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.LastBcFileDate)
                        D.LastBcFileTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LastBcFileTime, 0)
                        D.LastBcFileAudit = QSSHPNET.HPStrToVBStr(sQDBIInt.LastBcFileAudit)
                        D.UpdDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.UpdDate)
                        D.UpdTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.UpdTime, 0)
                        D.UpdAudit = QSSHPNET.HPStrToVBStr(sQDBIInt.UpdAudit)
                        ' XfrSet2 is not assigned in this branch, so a QDBI record returns it at
                        ' its default.
                        D.UpdMode = QSSHPNET.HPStrToVBStr(sQDBIInt.UpdMode)
                    Case Else
                        ' The parsed HP layout overwrites sHPInt. ByteArrayToString also reads
                        ' that same field from a Shared context.
                        sHPInt = sHPInt.FromString(str)
                        D.RefDi = QSSHPNET.HPStrToVBStr(sHPInt.RefDi)
                        D.IdNo = QSSHPNET.HPStrToVBStr(sHPInt.IdNo)
                        D.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        D.DiSet = QSSHPNET.HPStrToVBStr(sHPInt.DiSet)
                        D.InvSet = QSSHPNET.HPStrToVBStr(sHPInt.InvSet)
                        D.BcNum = QSSHPNET.HPStrToVBStr(sHPInt.BcNum)
                        D.DataTag = QSSHPNET.HPStrToVBStr(sHPInt.DataTag)
                        D.BcLocn = QSSHPNET.HPStrToVBStr(sHPInt.BcLocn)
                        D.SiNo = QSSHPNET.HPStrToVBStr(sHPInt.SiNo)
                        D.Department = QSSHPNET.HPStrToVBStr(sHPInt.Department)
                        D.Building = QSSHPNET.HPStrToVBStr(sHPInt.Building)
                        D.Floor = QSSHPNET.HPStrToVBStr(sHPInt.Floor)
                        D.Room = QSSHPNET.HPStrToVBStr(sHPInt.Room)
                        D.LocDescriptor = QSSHPNET.HPStrToVBStr(sHPInt.LocDescriptor)
                        D.AssDescriptor = QSSHPNET.HPStrToVBStr(sHPInt.AssDescriptor)
                        D.DispReason = QSSHPNET.HPStrToVBStr(sHPInt.DispReason)
                        ' DispDate is read from the four characters at offsets 150 to 153 of the
                        ' HP record.
                        D.DispDate = QSSHPNET.COMPToVBDate(sHPInt.DispDate)
                        D.XfrDi = QSSHPNET.HPStrToVBStr(sHPInt.XfrDi)
                        D.XfrSet = QSSHPNET.HPStrToVBStr(sHPInt.XfrSet)
                        D.CreateDate = QSSHPNET.COMPToVBDate(sHPInt.CreateDate)
                        D.CreateTime = QSSHPNET.COMPToVar(sHPInt.CreateTime, 0)
                        D.CreateAudit = QSSHPNET.HPStrToVBStr(sHPInt.CreateAudit)
                        D.CreateMode = QSSHPNET.HPStrToVBStr(sHPInt.CreateMode)
                        D.LastChgDate = QSSHPNET.COMPToVBDate(sHPInt.LastChgDate)
                        D.LastChgTime = QSSHPNET.COMPToVar(sHPInt.LastChgTime, 0)
                        D.LastChgAudit = QSSHPNET.HPStrToVBStr(sHPInt.LastChgAudit)
                        D.LastBcFileName = QSSHPNET.HPStrToVBStr(sHPInt.LastBcFileName)
                        D.LastBcFileDate = QSSHPNET.COMPToVBDate(sHPInt.LastBcFileDate)
                        D.LastBcFileTime = QSSHPNET.COMPToVar(sHPInt.LastBcFileTime, 0)
                        D.LastBcFileAudit = QSSHPNET.HPStrToVBStr(sHPInt.LastBcFileAudit)
                        D.UpdDate = QSSHPNET.COMPToVBDate(sHPInt.UpdDate)
                        D.UpdTime = QSSHPNET.COMPToVar(sHPInt.UpdTime, 0)
                        D.UpdAudit = QSSHPNET.HPStrToVBStr(sHPInt.UpdAudit)
                        D.UpdMode = QSSHPNET.HPStrToVBStr(sHPInt.UpdMode)
                        ' XfrSet2 is the last eight characters of the HP record, offsets 222 to
                        ' 229, and only this branch fills it.
                        D.XfrSet2 = QSSHPNET.HPStrToVBStr(sHPInt.XfrSet2)
                End Select

                Return (D)
            Catch Ex As Exception
                ' The message box blocks until the user dismisses it, and only then is the
                ' exception thrown. The original exception survives only as text in the new
                ' message, not as InnerException.
                MsgBox("Error in Public FromString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The text always comes from this instance's AsString for
        ''' the given format.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record boxed as the interface. Its field values are not copied into the
        ''' instance the method is called on.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Describes the HP record as consecutive one-byte ANSI characters. Each field starts where
        ''' the previous one ends, so the widths add up to the 230-character record. For example,
        ''' IdNo starts at offset 2 because RefDi occupies offsets 0 and 1.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDi As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend IdNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiSet As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend InvSet As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend BcNum As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DataTag As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BcLocn As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SiNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Department As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Building As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Floor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Room As Char()

            ''' <summary>
            ''' LocDescriptor spans offsets 88 to 117, and AssDescriptor follows at 118 to 147.
            ''' Together these are the two widest fields of the layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend LocDescriptor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend AssDescriptor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DispReason As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DispDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend XfrDi As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend XfrSet As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend CreateDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend CreateTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend CreateAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CreateMode As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastChgDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastChgTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastChgAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastBcFileName As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastBcFileDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastBcFileTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastBcFileAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend UpdDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend UpdTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend UpdAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend UpdMode As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend XfrSet2 As Char()

            ''' <summary>
            ''' Copies the structure into unmanaged memory, where each character field becomes one
            ''' ANSI byte, then copies those bytes into a managed array. The array is then turned
            ''' into a string with one character per byte, so a complete HP record yields a
            ''' 230-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array length equals size, so the Marshal.Copy below fills it exactly.
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Runs in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str and leaves this instance unchanged. Only the
            ''' first size bytes of the ANSI copy are read, so characters past offset 229 are
            ''' silently ignored.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to the layout width (230 characters
                    ' here), because PtrToStructure reads that many bytes from the ANSI copy
                    ' whatever the string length. Characters outside the ANSI code page are
                    ' replaced during the copy.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str?.PadRight(size))
                    ' [GetType] is this value's own type, so PtrToStructure builds a boxed
                    ' HPStruct from the unmanaged bytes, and CType unboxes it.
                    Dim retObject As HPStruct = CType(Marshal.PtrToStructure(ptr, [GetType]), HPStruct)
                    ' Frees the ANSI copy made by StringToHGlobalAnsi once the structure has been
                    ' built from it.
                    Marshal.FreeHGlobal(ptr)
                    Return retObject
                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the string length always equals the array
            ''' length. When the array is Nothing, it returns a blank record instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The width comes from sHPInt and is computed before the Nothing check. It is
                    ' only used for the blank result.
                    Dim byteArraySize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Assigning to the function name sets the return value, and GoTo Fini then
                        ' leaves without a Return. The result is 230 spaces, one per position of
                        ' the HP layout.
                        ByteArrayToString = New [String](Microsoft.VisualBasic.Space(1), byteArraySize)
                        GoTo Fini
                    End If
                    Dim retStringBuilder As New System.Text.StringBuilder()
                    For Each singleByte As Byte In byteArray
                        ' Chr uses the current ANSI code page for byte values above 127. The
                        ' result therefore matches what StringToHGlobalAnsi encoded only when both
                        ' use the same code page.
                        retStringBuilder.Append(Chr(singleByte))
                    Next
                    Return retStringBuilder.ToString()
                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
Fini:
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so "AB" becomes four bytes. This differs
            ''' from the one-byte ANSI form used by AsString and FromString. A Nothing argument
            ''' makes GetBytes throw, and that exception is reported and rethrown below.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' RefDi is three characters wide here, one more than in the HP layout. Every later
            ''' field is therefore shifted: IdNo starts at offset 3 and InvSet at 13.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RefDi As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend IdNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend InvSet As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend BcNum As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DataTag As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BcLocn As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SiNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Department As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Building As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Floor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Room As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend LocDescriptor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend AssDescriptor As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DispReason As Char()

            ''' <summary>
            ''' DispDate is eight characters at offsets 147 to 154 here, twice its width in the HP
            ''' layout. From this field on, the date, time and audit fields are all eight wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DispDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend XfrSet As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CreateDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CreateTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CreateAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CreateMode As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastChgDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastChgTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastChgAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastBcFileName As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastBcFileDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastBcFileTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastBcFileAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UpdDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UpdTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UpdAudit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend UpdMode As Char()

            ''' <summary>
            ''' Serializes the same way as the HP layout's AsString: StructureToPtr into unmanaged
            ''' memory, Copy into a byte array, and one character per byte. The result is a
            ''' QDBI-width string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Releases the unmanaged block on both the success path and the failure
                        ' path before the string is built.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_INVENTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
