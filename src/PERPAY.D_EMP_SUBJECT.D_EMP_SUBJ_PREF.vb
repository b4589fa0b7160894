#If TARGET_DB <> "INFORMIX" Then
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Structure D_EMP_SUBJECT
        Implements IMasterfileRetriever
        Partial Private Structure HPStruct

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim lStructSize As Integer = Marshal.SizeOf(Me)
                    ' This is the same conversion as QDBIStruct.FromString. A shorter str is
                    ' first padded with spaces to the structure size, and the result is a new
                    ' value, not Me.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lStructSize)))
                    Dim s As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return s
                Catch ex As Exception
                    ' MsgBox shows a modal dialog before the rethrow, so the caller sees the
                    ' ApplicationException only after the dialog is closed. The original
                    ' exception type survives only as text in the message.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim lStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CType(Space(1), Char), lStructSize)
                    End If
                    Dim text As String = ""
                    Dim bVal As Byte
                    For Each bVal In byteArray
                        text &= Chr(bVal).ToString
                    Next bVal
                    Return text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray

        End Structure 'HPStruct

        ''' <summary>
        ''' Field order and SizeConst widths define the record image byte for byte. With one
        ''' byte per character the record is 3+9+8+4+2+8+8+8+6 = 56 bytes, so moving or resizing
        ''' a field changes the database layout.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Each array must hold exactly SizeConst elements when the structure is
            ''' marshalled. StructureToPtr throws on a length mismatch, and that reaches the
            ''' caller as the ApplicationException from AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiSsn As Char() '3 characters

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CrCode As Char() 'number of characters

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Subject As Char() 'number of characters

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CertLevel As Char() 'number of characters

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char() 'number of characters

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char() 'YYYYMMDD

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char() 'HHMMSSTTT

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SortSeq As Char()

            Friend Function AsString() As String
                '---------------------------------------------------------------------
                ' PROCEDURE : AsString (Friend)
                '             This procedure will take a structure QDBIStruct and 
                '             make a string out of it by copying the bytes making up the structrure
                '             of QDBIStruct into a temporary byte array, then convert
                '             the contents of the byte array into a string and return
                '             the result.
                '             String is used as the base type due to the ease in manipulating
                '             the string type.
                '
                ' PARAMETERS: (I)=Input (O)=Output
                '             <none>
                '
                ' RETURNS   : String
                '             Returns the string made from the structure QDBIStruct.
                ' --------------------------------------------------------------------
                Dim byteArray As Byte()

                Try
                    Dim lStructSize As Integer = Marshal.SizeOf(Me)
                    ' ReDim takes the upper bound, so size minus one gives exactly size
                    ' elements, for example 0 to 55 for 56 bytes.
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lStructSize)
                    ' The bytes are copied to a managed array before the buffer is freed, so
                    ' the returned string does not depend on unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, lStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'AsString

            Friend Function FromString(ByVal str As String) As QDBIStruct
                '---------------------------------------------------------------------
                ' PROCEDURE : FromString (Friend)
                '             This procedure will populate the Me structure of 
                '             QDBIStruct by copying str from position 0 for the number
                '             of bytes returned by the sizeof function.
                ' PARAMETERS: (I)=Input (O)=Output
                '             str <I,ByVal,String>
                '                   String that represents the structure QDBIStruct.
                '
                ' RETURNS   : QDBIStruct
                '             Returns the populated QDBIStruct structure based on
                '             the sting parameter str.
                ' --------------------------------------------------------------------
                Try
                    Dim lStructSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the structure size, because
                    ' PtrToStructure reads that many bytes from the ANSI copy. Characters
                    ' above 127 are converted through the system ANSI code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lStructSize)))
                    ' PtrToStructure copies the bytes into a new value, so the unmanaged
                    ' buffer can be freed before it is returned. Me is used only for its type;
                    ' its own fields are not changed.
                    Dim s As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'FromString

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                '---------------------------------------------------------------------
                ' PROCEDURE : ByteArrayToString (Private Shared)
                '             This procedure will accept a ByteArray and translate it
                '             to a String and returns it.
                ' PARAMETERS: (I)=Input (O)=Output
                '             byteArray <I,ByVal,Byte()>
                '                   Bytes that represent the structure QDBIStruct.
                '
                ' RETURNS   : String
                '             Returns the string constructed using the contents of the byteArray
                ' --------------------------------------------------------------------
                Try
                    Dim lStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array yields a blank string of the full structure size rather
                    ' than an empty string, so the result always has the record width.
                    If (byteArray Is Nothing) Then
                        Return New String(CType(Space(1), Char), lStructSize)
                    End If
                    Dim text As String = ""
                    Dim bVal As Byte
                    For Each bVal In byteArray
                        ' Chr gives one character per byte, so the string length equals the
                        ' byte count, for example 56 for a full QDBIStruct image. Values 0 to
                        ' 127 map directly; 128 to 255 depend on the current code page.
                        text &= Chr(bVal).ToString
                    Next bVal
                    Return text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '---------------------------------------------------------------------
                ' PROCEDURE : StringToByteArray (Private Shared)
                '             This procedure will accept a String and translate it
                '             to a ByteArray and returns it.
                ' PARAMETERS: (I)=Input (O)=Output
                '             str <I,ByVal,String>
                '                   String that represents the structure QDBIStruct.
                '
                ' RETURNS   : Byte()
                '             Returns the byte() translated from the string.
                ' --------------------------------------------------------------------
                Try
                    Dim encoding As New UnicodeEncoding()
                    ' UnicodeEncoding writes two bytes per character (UTF-16 little-endian),
                    ' so a 56-character string gives 112 bytes. ByteArrayToString reads one
                    ' byte per character, so the two are not inverses of each other.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray

        End Structure 'QDBIStruct
    End Structure 'D_EMP_SUBJECT
    Partial Public Structure D_EMP_SUBJ_PREF
        Implements IMasterfileRetriever
        ''' <summary>
        ''' This is one subject preference record of an employee. AsString writes the members
        ''' below into either the QDBI or the HP fixed-width image; Tag, ExtraData and IsDirty
        ''' take no part in it.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public Dist As String
        Public Subject As String
        Public Rating As Integer
        Public GrdLo As String
        Public GrdHi As String
        Public ExcludeFlag As String
        Public Rfu As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        ''' <summary>
        ''' These are shared scratch structures. Every instance and every call of AsString and
        ''' GetSize use these same two values, and AsString overwrites their fields before
        ''' serializing them. FromString fills them too, and ByteArrayToString takes its fallback
        ''' width from them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        'Custom Code Starts Here
        'Custom Code Ends Here

        Public sub New(dummy as string)
            ' A structure cannot declare a parameterless constructor, so the unused string
            ' argument exists only to run this setup. A value made by a plain Dim or New
            ' D_EMP_SUBJ_PREF() keeps Tag and ExtraData as Nothing.
            Tag = New Object()
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            'Custom Code Starts Here
            'Custom Code Ends Here
        end Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            '---------------------------------------------------------------------
            ' PROCEDURE : GetSize (Public shared)
            '             The procedure accepts a string representing the name
            '             of the database technology (i.e., datafomat of structure)
            '             then returns the size of the structure used in the
            '             database technology indicated.
            '
            ' PARAMETERS: (I)=Input (O)=Output
            '             DataFormatString <I,ByVal,String>
            '                   String that specifies the datafomat of the
            '                   structure represented.
            '
            ' RETURNS   : Integer
            '             Returns the size of the structure.
            ' --------------------------------------------------------------------
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' As in AsString, the format name is trimmed and upper-cased here. So "qdbi"
                ' also selects the QDBI size; every other value gets the HP size.
                Try
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return (Marshal.SizeOf(sHPInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function 'GetSize

        ''' <summary>
        ''' The image is built in the shared scratch structure and returned as a string. No
        ''' member of this instance is changed.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            '---------------------------------------------------------------------
            ' PROCEDURE : AsString (Public)
            '             The procedure accepts a string representing the name
            '             of the database technology (i.e., datafomat of structure)
            '             then returns a string representing the database image
            '             of the structure based on the database technology
            '             selected by the caller.
            '
            ' PARAMETERS: (I)=Input (O)=Output
            '             DataFormatString <I,ByVal,String>
            '                   String that specifies the datafomat of the
            '                   structure represented.
            '
            ' RETURNS   : String
            '             Returns the string consisting of the datarecord image
            '             of the structure
            ' --------------------------------------------------------------------
            Dim temp As String = Trim(UCase(DataFormatString))
            ' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI image.
            ' Any other value produces the HP image.
            If temp = "QDBI" Then
                Try
                    ' The QDBI image has no Ssn0 or Dist field, so those members are ignored
                    ' in this branch. Its numbers go through VarToHPUnsignedNum and
                    ' VBDateToHPUnsignedNum rather than the COMP converters.
                    With sQDBIInt
                        If Not (DiSsn Is Nothing) Then
                            ' The QDBI DiSsn field is three wide and goes through
                            ' InflateString with "0", while the HP image gives it two
                            ' characters. A missing value is passed on as three spaces.
                            .DiSsn = InflateString(DiSsn.PadRight(3), 3, "0", False)
                        Else
                            .DiSsn = InflateString(Space(3), 3, "0", False)
                        End If
                        ' Ssn is an Integer, whose maximum of 2,147,483,647 has ten digits, so
                        ' every nine-digit number fits the width of 9.
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not (Subject Is Nothing) Then
                            ' Null strings become blanks of the field width. PadRight only
                            ' lengthens, so a value longer than the width is passed on whole,
                            ' together with the width argument.
                            .Subject = VBStrToHPStr(Subject.PadRight(4), 4)
                        Else
                            .Subject = VBStrToHPStr(Space(4), 4)
                        End If
                        .Rating = VarToHPUnsignedNum(Rating, 4, 0)
                        If Not (GrdLo Is Nothing) Then
                            .GrdLo = VBStrToHPStr(GrdLo.PadRight(2), 2)
                        Else
                            .GrdLo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (GrdHi Is Nothing) Then
                            .GrdHi = VBStrToHPStr(GrdHi.PadRight(2), 2)
                        Else
                            .GrdHi = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (ExcludeFlag Is Nothing) Then
                            .ExcludeFlag = VBStrToHPStr(ExcludeFlag.PadRight(1), 1)
                        Else
                            .ExcludeFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not (Rfu Is Nothing) Then
                            .Rfu = VBStrToHPStr(Rfu.PadRight(1), 1)
                        Else
                            .Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not (AuditId Is Nothing) Then
                            ' AuditId is given width 8 here and width 4 in the HP image, so
                            ' the same value is written at different widths per format.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    Return (sQDBIInt.AsString)
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not (DiSsn Is Nothing) Then
                            .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2)
                        Else
                            .DiSsn = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Ssn0 and Dist are written only to the HP image; they have no
                        ' counterpart in the QDBI branch.
                        .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not (Dist Is Nothing) Then
                            .Dist = VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Subject Is Nothing) Then
                            .Subject = VBStrToHPStr(Subject.PadRight(4), 4)
                        Else
                            .Subject = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Rating, AuditDate and AuditTime use the COMP converters in the HP
                        ' image, where the QDBI branch uses the unsigned-number converters.
                        ' The digit counts stay 4 for Rating and 8 for AuditTime.
                        .Rating = VarToCOMP(Rating, 4, 0)
                        If Not (GrdLo Is Nothing) Then
                            .GrdLo = VBStrToHPStr(GrdLo.PadRight(2), 2)
                        Else
                            .GrdLo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (GrdHi Is Nothing) Then
                            .GrdHi = VBStrToHPStr(GrdHi.PadRight(2), 2)
                        Else
                            .GrdHi = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (ExcludeFlag Is Nothing) Then
                            .ExcludeFlag = VBStrToHPStr(ExcludeFlag.PadRight(1), 1)
                        Else
                            .ExcludeFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not (Rfu Is Nothing) Then
                            .Rfu = VBStrToHPStr(Rfu.PadRight(1), 1)
                        Else
                            .Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not (AuditId Is Nothing) Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                    End With
                    Return (sHPInt.AsString)
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJ_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function 'AsString
        
        'Custom Code Starts Here

        'Custom Code Ends Here
    End Structure 'D_EMP_SUBJ_PREF
End Class 'PERPAY
#End If
