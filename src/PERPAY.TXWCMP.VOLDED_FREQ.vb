#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region
#Region " Imports "

Imports System.Runtime.InteropServices
Imports LorroZo.Databases.QSSFILES
Imports LorroZo.Databases.PERPAY
Imports LorroZo.QSSNETBase
Imports LorroZo.TELTANORNetBase.clsFieldProcessing
Imports LorroZo.QSSNETShared.PERPAY.CmpRcd


#End Region

Partial Public Class PERPAY

#Region " TXWCMP - PERPAY Tax Web Compare Structure "

    Partial Public Structure TXWCMP
        Implements IMasterfileRetriever

#Region " HP Help Code "

        ''' <summary>
        ''' WE Need the Binary current version of this structure here
        ''' </summary>
        ''' <remarks>
        ''' The first part of this is the original structure and then all the sub items
        ''' must be placed in between the first one and the last one
        ''' </remarks>
        Private Structure HPStruct
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpEffDate() As Char
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpAuditDate() As Char
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpAuditId() As Char
            '*30*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxwcmpComment() As Char


            '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_1() As Char '*6.6*
            ''' <summary>
            ''' Marshalling lays fields out in declaration order as one-byte ANSI chars with no
            ''' padding. So Rate_1 starts at offset 42 (4+4+4+30) and each rate takes 4 bytes.
            ''' Reordering or resizing any field moves every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_2() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_3() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_4() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_5() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxwcmpRate_6() As Char '*6.6*
            '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_1() As Char '*1*
            ''' <summary>
            ''' CapFlag_1 sits at offset 66 (42 + 6×4), and each flag takes one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_2() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_3() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_4() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_5() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_6() As Char '*1*
            '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_1() As Char '*6.2*
            ''' <summary>
            ''' MaxAmt_1 starts at offset 72 (66 + 6). Six 6-byte amounts end the block at byte
            ''' 108.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_2() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_3() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_4() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_5() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpMaxAmt_6() As Char '*6.2*
            ''' <summary>
            ''' Utility class that will break out the datablock into the string for just this blank
            ''' We could make this a shared module and create the string for the LAST SubType only
            ''' then combine it all together
            ''' </summary>
            ''' <returns>a string datablock for ONLY this structure instance - use the lead as the position</returns>
            Friend Function AsString() As String
                Try
                    ' The byte count, the managed buffer and the unmanaged block all use the
                    ' same marshalled size, 108 for this layout. That keeps the returned
                    ' string exactly one block wide.
                    Dim intsize As Int32 = Marshal.SizeOf(Me)
                    Dim databuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrdest As IntPtr = Marshal.AllocHGlobal(intsize)
                    Try
                        Marshal.StructureToPtr(Me, ptrdest, True)
                        Marshal.Copy(ptrdest, databuffer, 0, intsize)
                    Finally
                        Marshal.FreeHGlobal(ptrdest)
                    End Try
                    ' Each byte becomes one char, so the string length equals the byte count
                    ' and every field keeps its fixed offset within the string.
                    Return ByteArrayToString(databuffer)
                Catch ex As Exception
                    ' The message box is modal and blocks until dismissed. The rethrown
                    ' ApplicationException carries the original message and stack trace only
                    ' as text, not as InnerException, so callers cannot catch by the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Takes a string datablock and puts it into a STRUCT if you pass in the LEAD of the NEXT SET of DATA
            ''' </summary>
            ''' <param name="str">String of DataBlock that is (possibly) ready for egress</param>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim buflen = Marshal.SizeOf(Me)
                    ' str is read from its first character and converted through the system
                    ' ANSI code page. PtrToStructure then reads one full block from the start
                    ' of the buffer, so str must begin at this record's lead, and a shorter str
                    ' is padded with spaces to 108 characters.
                    Dim ptrdest As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(buflen)))
                    Dim stcTemp = CType(Marshal.PtrToStructure(ptrdest, Me.GetType), HPStruct)
                    ' PtrToStructure copies the data into new managed Char arrays, so the
                    ' unmanaged buffer can be freed before the struct is returned.
                    Marshal.FreeHGlobal(ptrdest)
                    Return stcTemp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a byte array back into a string
            ''' package private - used ONLY in the instance
            ''' </summary>
            ''' <param name="byteArray">bytes from a structure as built in memory</param>
            ''' <returns>a string version of the BYTE array</returns>
            ''' <remarks>Used by the STRUCT ONLY</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim intsize As Int32 = Marshal.SizeOf(sHPInt)
                    ' Nothing yields a block of spaces as wide as sHPInt marshals to. The
                    ' output stays fixed width instead of becoming empty.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), intsize)
                    Dim builder As New System.Text.StringBuilder
                    Dim byteItem As Byte
                    For Each byteItem In byteArray
                        ' Chr maps each byte to one char. Values above 127 depend on the
                        ' current code page, so such characters survive a round trip only when
                        ' that page matches the one StringToHGlobalAnsi uses.
                        builder.Append(Chr(byteItem))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a String to a Byte array - CAUTION - this is 2 bytes wide 
            ''' unicode - ANSI is 1 byte wide - this structure is stored as an ANSI data block
            ''' This assumes that UNICODE is the incoming datatype
            ''' package private - used by the instance only
            ''' </summary>
            ''' <param name="str">the string of the correct length</param>
            ''' <returns>
            ''' a byte array - UNICODE (2 bytes per character)
            ''' </returns>
            ''' <remarks>use by the STRUCT only</remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 gives two bytes per character, so a 108-character block becomes
                    ' 216 bytes. That is twice the ANSI layout, and these bytes cannot be read
                    ' back directly as a block.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region
#Region " QDBI Help Code "

        ''' <summary>
        ''' Set this up for the items in the field
        ''' </summary>
        Private Structure QDBIStruct
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxwcmpEffDate() As Char
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxwcmpAuditDate() As Char
            '*4*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxwcmpAuditId() As Char
            '*30*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxwcmpComment() As Char
            '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_1() As Char '*6.6*
            ''' <summary>
            ''' In this layout the leading fields are wider, so Rate_1 starts at offset 54
            ''' (8+8+8+30). Each rate here takes 6 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_2() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_3() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_4() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_5() As Char '*6.6*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxwcmpRate_6() As Char '*6.6*
            '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_1() As Char '*1*
            ''' <summary>
            ''' CapFlag_1 sits at offset 90 (54 + 6×6), and each flag takes one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_2() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_3() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_4() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_5() As Char '*1*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxwcmpCapFlag_6() As Char '*1*
            '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_1() As Char '*6.2*
            ''' <summary>
            ''' MaxAmt_1 starts at offset 96 (90 + 6). Six 12-byte amounts end the block at byte
            ''' 168.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_2() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_3() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_4() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_5() As Char '*6.2*
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxwcmpMaxAmt_6() As Char '*6.2*
            ''' <summary>
            ''' Utility class that will break out the datablock into the string for just this blank
            ''' We could make this a shared module and create the string for the LAST SubType only
            ''' then combine it all together
            ''' </summary>
            ''' <returns>a string datablock for ONLY this structure instance - use the lead as the position</returns>
            Friend Function AsString() As String
                Try
                    ' This layout marshals to 168 bytes against 108 for HPStruct. A string
                    ' built by one structure must never be parsed with the other, or every
                    ' field after the first is shifted.
                    Dim intsize As Int32 = Marshal.SizeOf(Me)
                    Dim databuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrdest As IntPtr = Marshal.AllocHGlobal(intsize)
                    Try
                        Marshal.StructureToPtr(Me, ptrdest, True)
                        Marshal.Copy(ptrdest, databuffer, 0, intsize)
                    Finally
                        Marshal.FreeHGlobal(ptrdest)
                    End Try
                    Return ByteArrayToString(databuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Takes a string datablock and puts it into a STRUCT if you pass in the LEAD of the NEXT SET of DATA
            ''' </summary>
            ''' <param name="str">String of DataBlock that is (possibly) ready for egress</param>        
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim buflen = Marshal.SizeOf(Me)
                    ' str must begin at this record's lead, and a shorter str is padded with spaces
                    ' to 168 characters, because a full block is read from its start.
                    Dim ptrdest As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(buflen)))
                    Dim stcTemp = CType(Marshal.PtrToStructure(ptrdest, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptrdest)
                    Return stcTemp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a byte array back into a string
            ''' package private - used ONLY in the instance
            ''' </summary>
            ''' <param name="byteArray">bytes from a structure as built in memory</param>
            ''' <returns>a string version of the BYTE array</returns>
            ''' <remarks>Used by the STRUCT ONLY</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim intsize As Int32 = Marshal.SizeOf(sQDBIInt)
                    ' Nothing yields a block of spaces as wide as sQDBIInt marshals to,
                    ' keeping the output fixed width.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), intsize)
                    Dim builder As New System.Text.StringBuilder
                    Dim byteItem As Byte
                    For Each byteItem In byteArray
                        builder.Append(Chr(byteItem))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a String to a Byte array - CAUTION - this is 2 bytes wide 
            ''' unicode - ANSI is 1 byte wide - this structure is stored as an ANSI data block
            ''' This assumes that UNICODE is the incoming datatype
            ''' package private - used by the instance only
            ''' </summary>
            ''' <param name="str">the string of the correct length</param>
            ''' <returns>
            ''' a byte array - UNICODE (2 bytes per character)
            ''' </returns>
            ''' <remarks>use by the STRUCT only</remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A 168-character block becomes 336 bytes here, twice its ANSI width.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXWCMP.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region


    End Structure

#End Region

#Region " VOLDED_FREQ - PERPAY Voluntary Deduction Frequency Structure "

    Partial Public Structure VOLDED_FREQ
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Freq As String
        Public Name As String
        Public Abbr As String
        Public PayCycle As String
        Public Flag2 As String
        Public Flag3 As String
        Public Flag4 As String
        <ArraySize(51)> Public PeriodFlags() As String
        Public Unused As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' These shared instances serve only as arguments to Marshal.SizeOf. The size depends
        ''' on the type, not on field contents, so the instances are never filled.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' dummy is never read. A Structure cannot declare a parameterless constructor, so only
        ''' this overload allocates Tag, ExtraData and PeriodFlags. Instances made any other way
        ''' keep all three as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 51 gives 52 elements, indices 0 to 51. Each element stays
            ' Nothing until set.
            ReDim PeriodFlags(51)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the wider layout. Any other
            ' value, including Nothing or an empty string, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

#End Region

End Class
