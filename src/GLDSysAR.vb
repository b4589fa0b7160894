' Converts fixed-length master-file records between raw record strings and typed structures, for
' two byte layouts chosen by a format name: "QDBI", or any other name for the HP layout.
' D_AR_EXPECTED.FromString marshals the string into a private layout structure of one-byte Char
' arrays. It then turns each array into a String and passes it to the shared decoder matching that
' field's encoding, filling the public String, Date, Double and Integer fields. Parsing writes
' each decoded layout back into a shared field, so that field always holds the last record parsed
' in that format. D_AR_RECEIVED declares a second record's fields, a constructor that sets up Tag
' and ExtraData, and GetSize, which reports the byte length of a record in the chosen layout.
' Every failure is first shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Imports System.Runtime.InteropServices
Imports TELTANOR.GddGeneral
Imports TELTANOR.ComponentSupport
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.Databases.GLDSYS
Imports LorroZo.QSSDBBase.QSSMPEDBBase

Partial Public Class GLDSYS

#Region " Structures "
#Region " Master file structures "
    Partial Public Structure D_AR_EXPECTED
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Decoded values of one record: the HP branch of FromString fills every field here, and
        ''' the QDBI branch fills all of them except MapAcctclass.
        ''' </summary>
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DateStamp As Date
        Public Reference As String
        Public Desc As String
        Public Acctclass As String
        Public Amount As Double
        Public GlOb As String
        Public Kind As String
        Public MapFlag As String
        Public Filler As String
        Public Vendor As String
        Public Po As String
        Public AuditDate As Date
        Public AuditId As String
        ''' <summary>
        ''' Both branches pass the decoded value through CInt, which rounds a fraction to the
        ''' nearest integer and throws OverflowException outside the Integer range; the Catch in
        ''' FromString reports that like any other failure.
        ''' </summary>
        Public AuditTime As Integer
        Public MapAcctclass As String

        ''' <summary>
        ''' Builds and returns a new record and never changes the instance it is called on. The
        ''' format name is trimmed and upper-cased, so " qdbi" selects the QDBI layout, while any
        ''' other value, including Nothing or an empty string, falls to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_AR_EXPECTED
            Try
                Dim tmpRec As New D_AR_EXPECTED(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is assigned back to the shared sQDBIInt, and the lines
                        ' below read from that shared copy, so each QDBI parse replaces the
                        ' previous one.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout holds RefDist in three characters and RefYear in four,
                        ' so both go through their own decoders (DeflateString and
                        ' QDBIYearToVBStr) rather than the plain text conversion used for the
                        ' other text fields.
                        tmpRec.RefDist = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        tmpRec.RefYear = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        tmpRec.No = HPStrToVBStr(New String(sQDBIInt.No))
                        ' The QDBI layout has no DiNo or YrNo field, so both are decoded again
                        ' from the RefDist and RefYear source arrays and end up equal to the two
                        ' values above.
                        tmpRec.DiNo = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        tmpRec.YrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        ' QDBI dates are 8-character fields read by HPUnsignedNumToVBDate, whereas
                        ' the HP layout stores them in 4 characters read by COMPToVBDate.
                        tmpRec.DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                        tmpRec.Reference = HPStrToVBStr(New String(sQDBIInt.Reference))
                        tmpRec.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                        tmpRec.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        tmpRec.Amount = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                        tmpRec.GlOb = HPStrToVBStr(New String(sQDBIInt.GlOb))
                        tmpRec.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                        tmpRec.MapFlag = HPStrToVBStr(New String(sQDBIInt.MapFlag))
                        tmpRec.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                        tmpRec.Vendor = HPStrToVBStr(New String(sQDBIInt.Vendor))
                        tmpRec.Po = HPStrToVBStr(New String(sQDBIInt.Po))
                        tmpRec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        tmpRec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        tmpRec.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    ' Every format name other than QDBI takes this branch. It is also the only
                    ' branch that sets MapAcctclass, because only the HP layout carries that
                    ' field.
                    Case Else
                        ' As in the QDBI branch, the result is stored in the shared sHPInt before
                        ' its fields are read.
                        sHPInt = sHPInt.FromString(str)
                        tmpRec.RefDist = HPStrToVBStr(New String(sHPInt.RefDist))
                        tmpRec.RefYear = HPStrToVBStr(New String(sHPInt.RefYear))
                        tmpRec.No = HPStrToVBStr(New String(sHPInt.No))
                        tmpRec.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        tmpRec.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                        tmpRec.DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
                        tmpRec.Reference = HPStrToVBStr(New String(sHPInt.Reference))
                        tmpRec.Desc = HPStrToVBStr(New String(sHPInt.Desc))
                        tmpRec.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                        tmpRec.Amount = CDbl(COMP3ToVar(New String(sHPInt.Amount), 13, 2))
                        tmpRec.GlOb = HPStrToVBStr(New String(sHPInt.GlOb))
                        tmpRec.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                        tmpRec.MapFlag = HPStrToVBStr(New String(sHPInt.MapFlag))
                        tmpRec.Filler = HPStrToVBStr(New String(sHPInt.Filler))
                        tmpRec.Vendor = HPStrToVBStr(New String(sHPInt.Vendor))
                        tmpRec.Po = HPStrToVBStr(New String(sHPInt.Po))
                        tmpRec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        tmpRec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        tmpRec.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                        tmpRec.MapAcctclass = HPStrToVBStr(New String(sHPInt.MapAcctclass))
                End Select
                FromString = tmpRec
            Catch exThrown As Exception
                ' The message box is modal, so the call neither returns nor throws until the box
                ' is closed.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                ' The original message and stack trace reach the caller only as text in the new
                ' exception's message.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this record by calling AsString with the same format name. It is the
        ''' counterpart of StringToObject.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly decoded record boxed as the interface. Because D_AR_EXPECTED is a
        ''' structure, this instance stays unchanged, and callers must use the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Byte image of one HP record. With no CharSet given, each Char array marshals as one-byte
        ''' ANSI characters, so the SizeConst values are byte widths, laid out in declared order
        ''' with no padding, adding up to 192.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            ''' <summary>
            ''' Eight bytes of the record, read by COMP3ToVar in FromString rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Vendor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Po() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' The last 40 bytes of the record, at offsets 152 to 191, after the 152 bytes of the
            ''' fields above.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend MapAcctclass() As Char

            ''' <summary>
            ''' The structure is marshalled into unmanaged memory of exactly its size and copied
            ''' into a byte array. Each byte then becomes one character, giving a 192-character
            ''' string. The Finally frees the memory even when marshalling fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrMemory As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrMemory, True)
                        Marshal.Copy(ptrMemory, byteArray, 0, iStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptrMemory)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch exThrown As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reverse of AsString. The string is written to unmanaged memory as ANSI bytes, and
            ''' PtrToStructure copies those bytes into new Char arrays of the declared widths. Me
            ''' serves only to supply the size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character, and PtrToStructure
                    ' then reads a full HP record (192 bytes) from that buffer whatever the string
                    ' length. So a shorter str is first padded with spaces to one complete record,
                    ' and any characters past it are ignored.
                    Dim ptrMemory As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    ' PtrToStructure returns Object, and assigning it to HPStruct without a cast
                    ' compiles only because Option Strict is Off at the top of the file.
                    Dim tmpStruct As HPStruct = Marshal.PtrToStructure(ptrMemory, Me.GetType)
                    ' The buffer can be released here because PtrToStructure has already copied
                    ' its bytes into the new structure's managed arrays.
                    Marshal.FreeHGlobal(ptrMemory)
                    FromString = tmpStruct
                Catch exThrown As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so 192 bytes give 192 characters.
            ''' Values from 128 to 255 go through the current code page, which must match the ANSI
            ''' code page used by FromString for binary fields to survive a round trip.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a record of all spaces, as long as the shared HP
                    ' instance, instead of an exception.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    Dim sTemp As New System.Text.StringBuilder
                    For Each B As Byte In byteArray
                        sTemp.Append(Chr(B))
                    Next
                    ByteArrayToString = sTemp.ToString
                Catch exThrown As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses UTF-16 little-endian encoding, two bytes per character, unlike the
            ''' one-byte-per-character record strings that AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch exThrown As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ' AR EXPECTED TRANSACTION MASTER FILE (GL025)
        Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record image of 185 bytes. Compared with HPStruct, it drops DiNo, YrNo and
            ''' MapAcctclass. It also widens RefDist, RefYear, DateStamp, Acctclass, Amount,
            ''' AuditDate, AuditId and AuditTime, while the other fields keep the HP widths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2 + 1)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5 + 1)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            ''' <summary>
            ''' Twice the width of the HP amount, decoded as a signed number by QDBISignedNumToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5 + 1)> Friend Vendor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Po() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshalling as the HP AsString, here giving a 185-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrMemory As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrMemory, True)
                        Marshal.Copy(ptrMemory, byteArray, 0, iStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptrMemory)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch exThrown As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves the instance it is called on untouched, which is
            ''' why D_AR_EXPECTED.FromString assigns the result back to sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(Me)
                    ' As with the HP layout, a shorter str is first padded with spaces to a full
                    ' QDBI record of 185 characters, because PtrToStructure reads that many bytes
                    ' from the ANSI copy.
                    Dim ptrMemory As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    ' As in the HP version, assigning the Object from PtrToStructure relies on
                    ' Option Strict Off.
                    Dim tmpStruct As QDBIStruct = Marshal.PtrToStructure(ptrMemory, Me.GetType)
                    Marshal.FreeHGlobal(ptrMemory)
                    FromString = tmpStruct
                Catch exThrown As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Sized from the shared QDBI instance, so a Nothing array yields 185 spaces.
                    Dim size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    Dim sTemp As New System.Text.StringBuilder
                    For Each B As Byte In byteArray
                        sTemp.Append(Chr(B))
                    Next
                    ByteArrayToString = sTemp.ToString
                Catch exThrown As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch exThrown As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    ' AR RECEIVED TRANSACTION MASTER FILE (GL070)
    Partial Public Structure D_AR_RECEIVED
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor. A D_AR_RECEIVED taken as a
        ''' default structure value leaves both Nothing, so ExtraData must be checked before use.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DateStamp As Date
        Public DateEnt As Date
        Public Desc As String
        Public Acctclass As String
        Public Amount As Double
        Public GlOb As String
        Public ReconAmount As Double
        Public ReconOb As String
        Public Kind As String
        Public PostType As String
        Public UseXrGlObFlag As String
        Public DebitObjtFlag As String
        Public DebitObjt As String
        Public Filler As String
        Public Deposit As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer
        Public SeqNo As Integer
        ''' <summary>
        ''' Shared instances measured by GetSize. Marshal.SizeOf depends only on their type, so
        ''' their contents never change the result.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes a
        ''' parameter it never reads. Any argument, Nothing included, gives a fresh Tag, an empty
        ''' ExtraData and every other field at its default.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of one record in the chosen layout. As in the Case
        ''' Else of D_AR_EXPECTED.FromString, anything other than QDBI, including Nothing or an
        ''' empty name, gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, as in FromString, so " qdbi" also
            ' selects the QDBI size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf throws if the layout cannot be marshalled, and that failure
                    ' is reported and rethrown below.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch exThrown As Exception
                    ' The text names this branch GetSizeQDBI and the other GetSizeMPE, so the
                    ' message shows which layout was being measured.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch exThrown As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & exThrown.Message.ToString & "<stacktrace>" & exThrown.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
#End Region
#End Region

End Class
