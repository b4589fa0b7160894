' Converts one dictionary record between the string fields of M_DICTIONARY and a fixed-width
' character image, in one of two layouts chosen by a format string. The public AsString fills an
' inner layout structure field by field through the VB-to-HP converters. It then marshals that
' structure to unmanaged memory and reads it back as one character per byte. FromString runs the
' reverse path: the text is copied into unmanaged memory, marshaled into the layout structure, and
' each field is decoded into a new M_DICTIONARY. Both directions leave the converted layout in the
' sHPInt or sQDBIInt member, and the IMasterfileRetriever methods forward to them.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Text

Partial Public Class PERPAY


   Partial Public Structure M_DICTIONARY
      Implements TELTANORNetBase.IMasterfileRetriever



      ''' <summary>
      ''' Fixed-width image of the non-QDBI layout. Each SizeConst sets a field's width in
      ''' characters, and the widths add up to 104, so the declaration order here is the order of
      ''' the text produced and parsed.
      ''' </summary>
      Private Structure HPStruct
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
    Friend MdcFieldName() As Char '//0>15      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
    Friend MdcName() As Char '//16>45      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
    Friend MdcDataSet() As Char '//46>61      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
    Friend MdcDataSetType() As Char '//62>63       * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
    Friend MdcItemName() As Char '//64>79      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend MdcItemType() As Char '//80>80      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend MdcEditType() As Char '//81>81      * @EQ BLANK
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
    Friend MdcItemLen() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
    Friend MdcSubItemStart() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
    Friend MdcSubItemNumChars() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
    Friend MdcNumDecPlaces() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend MdcRetrievalTime() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend Filler() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
    Friend MdcAuditId() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
    Friend MdcAuditDate() As Char
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
    Friend MdcAuditTime() As Char

         ''' <summary>
         ''' Returns the record as fixed-width text with one character per marshaled byte, which the
         ''' public AsString passes back unchanged.
         ''' </summary>
         Friend Function AsString() As String
            Try
               ' The structure is copied into unmanaged memory and then into a managed byte array
               ' because marshaling is what lays the fixed-size Char arrays out as contiguous
               ' fixed-width bytes.
               Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
               Dim byteArr As Byte() = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
               Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(sz)
               Try
                  Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                  Runtime.InteropServices.Marshal.Copy(ptr, byteArr, 0, sz)
               Finally
                  ' Runs in Finally so the unmanaged buffer is released even when StructureToPtr
                  ' or Copy throws.
                  Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
               End Try
               AsString = ByteArrayToString(byteArr)
            Catch ex As Exception
               ' Failures are shown in a message box and then rethrown as an ApplicationException
               ' whose text carries the original message and stack trace, so callers see that one
               ' exception type from each member in this file.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function

         ''' <summary>
         ''' Reverse of AsString: reads str as ANSI bytes laid out in field order and returns a new
         ''' HPStruct. Me supplies only the size and the type.
         ''' </summary>
         Friend Function FromString(str As String) As M_DICTIONARY.HPStruct
            Try
               Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
               ' Padding to the marshaled size keeps the unmanaged buffer at least as long as the
               ' structure. A short input such as an empty string therefore fills the unused slots
               ' with blanks, and any characters beyond sz are ignored.
               Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
               ' PtrToStructure returns Object, and Option Strict Off lets it be assigned to
               ' HPStruct without an explicit cast.
               Dim ret As M_DICTIONARY.HPStruct = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
               Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
               Return ret
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' Gives the width of the blank result when no bytes are supplied: one space per
               ' byte of the marshaled sHPInt, so a Nothing input still yields a record-sized
               ' string.
               Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(M_DICTIONARY.sHPInt)
               If byteArray Is Nothing Then
                  ByteArrayToString = New String(Space(1), sz)
                  Exit Function
               End If
               Dim str As New StringBuilder
               Dim intindex As Integer
               ' Each byte is widened to Integer and mapped through Chr, one character per byte.
               ' The string length therefore equals the marshaled size, and field offsets carry
               ' over unchanged.
               For Each intindex In byteArray
                  str.Append(Chr(intindex))
               Next

               ByteArrayToString = str.ToString()

            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim _encoder As Text.UnicodeEncoding = New Text.UnicodeEncoding()
               Return _encoder.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

         End Function

      End Structure

      ''' <summary>
      ''' Serializes this record. The format string is trimmed and upper-cased first, so " qdbi "
      ''' selects the QDBI layout and any other value, blank included, selects the HP layout.
      ''' </summary>
      Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
         Try
            Dim str As String = Trim(UCase(DataFormatString))

            If str = "QDBI" Then

               With sQDBIInt

                  ' Each text field is right-padded to its slot width before conversion, and a
                  ' Nothing field becomes all spaces. For example, MdcName "ABC" becomes "ABC"
                  ' followed by 27 spaces.
                  If Not MdcFieldName Is Nothing Then
                     .MdcFieldName = VBStrToHPStr(MdcFieldName.PadRight(16), 16)
                  Else
                     .MdcFieldName = VBStrToHPStr(Space(16), 16)
                  End If
                  If Not MdcName Is Nothing Then
                     .MdcName = VBStrToHPStr(MdcName.PadRight(30), 30)
                  Else
                     .MdcName = VBStrToHPStr(Space(30), 30)
                  End If
                  ' The QDBI layout is wider than the HP one for MdcDataSet (32 against 16),
                  ' MdcItemName (56 against 16) and MdcAuditId (8 against 4), and it has no
                  ' MdcDataSetType.
                  If Not MdcDataSet Is Nothing Then
                     .MdcDataSet = VBStrToHPStr(MdcDataSet.PadRight(32), 32)
                  Else
                     .MdcDataSet = VBStrToHPStr(Space(32), 32)
                  End If
                  If Not MdcItemName Is Nothing Then
                     .MdcItemName = VBStrToHPStr(MdcItemName.PadRight(56), 56)
                  Else
                     .MdcItemName = VBStrToHPStr(Space(56), 56)
                  End If
                  If Not MdcItemType Is Nothing Then
                     .MdcItemType = VBStrToHPStr(MdcItemType.PadRight(1), 1)
                  Else
                     .MdcItemType = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not MdcEditType Is Nothing Then
                     .MdcEditType = VBStrToHPStr(MdcEditType.PadRight(1), 1)
                  Else
                     .MdcEditType = VBStrToHPStr(Space(1), 1)
                  End If

                  ' In this layout, numbers and the audit date use the HP unsigned-number
                  ' encoders, where the other branch uses the COMP encoders. FromString's QDBI
                  ' branch uses the matching decoders, so keep the two sides paired when editing
                  ' either one.
                  .MdcItemLen = VarToHPUnsignedNum(MdcItemLen, 4, 0)
                  .MdcSubItemStart = VarToHPUnsignedNum(MdcSubItemStart, 4, 0)
                  .MdcSubItemNumChars = VarToHPUnsignedNum(MdcSubItemNumChars, 4, 0)
                  .MdcNumDecPlaces = VarToHPUnsignedNum(MdcNumDecPlaces, 4, 0)

                  If Not MdcRetrievalTime Is Nothing Then
                     .MdcRetrievalTime = VBStrToHPStr(MdcRetrievalTime.PadRight(1), 1)
                  Else
                     .MdcRetrievalTime = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not Filler Is Nothing Then
                     .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                  Else
                     .Filler = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not MdcAuditId Is Nothing Then
                     .MdcAuditId = VBStrToHPStr(MdcAuditId.PadRight(8), 8)
                  Else
                     .MdcAuditId = VBStrToHPStr(Space(8), 8)
                  End If

                  .MdcAuditDate = VBDateToHPUnsignedNum(MdcAuditDate)

                  .MdcAuditTime = VarToHPUnsignedNum(MdcAuditTime, 8, 0)

               End With

               ' The text is built from the member structure, which still holds this record after
               ' the call returns.
               AsString = sQDBIInt.AsString

            Else

               ' HP layout: the widths passed here match the SizeConst values in HPStruct, e.g. 16
               ' for MdcDataSet and 2 for MdcDataSetType.
               With sHPInt

                  If Not MdcFieldName Is Nothing Then
                     .MdcFieldName = VBStrToHPStr(MdcFieldName.PadRight(16), 16)
                  Else
                     .MdcFieldName = VBStrToHPStr(Space(16), 16)
                  End If
                  If Not MdcName Is Nothing Then
                     .MdcName = VBStrToHPStr(MdcName.PadRight(30), 30)
                  Else
                     .MdcName = VBStrToHPStr(Space(30), 30)
                  End If
                  If Not MdcDataSet Is Nothing Then
                     .MdcDataSet = VBStrToHPStr(MdcDataSet.PadRight(16), 16)
                  Else
                     .MdcDataSet = VBStrToHPStr(Space(16), 16)
                  End If
                  ' MdcDataSetType exists only in this layout. It fills the two characters between
                  ' MdcDataSet and MdcItemName in HPStruct.
                  If Not MdcDataSetType Is Nothing Then
                     .MdcDataSetType = VBStrToHPStr(MdcDataSetType.PadRight(2), 2)
                  Else
                     .MdcDataSetType = VBStrToHPStr(Space(2), 2)
                  End If
                  If Not MdcItemName Is Nothing Then
                     .MdcItemName = VBStrToHPStr(MdcItemName.PadRight(16), 16)
                  Else
                     .MdcItemName = VBStrToHPStr(Space(16), 16)
                  End If
                  If Not MdcItemType Is Nothing Then
                     .MdcItemType = VBStrToHPStr(MdcItemType.PadRight(1), 1)
                  Else
                     .MdcItemType = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not MdcEditType Is Nothing Then
                     .MdcEditType = VBStrToHPStr(MdcEditType.PadRight(1), 1)
                  Else
                     .MdcEditType = VBStrToHPStr(Space(1), 1)
                  End If

                  ' These go through the COMP encoders into HPStruct slots that are 2 characters
                  ' wide (4 for MdcAuditTime). FromString decodes them with COMPToVar and
                  ' COMPToVBDate, so any change here needs the matching change there.
                  .MdcItemLen = VarToCOMP(MdcItemLen, 4, 0)
                  .MdcSubItemStart = VarToCOMP(MdcSubItemStart, 4, 0)
                  .MdcSubItemNumChars = VarToCOMP(MdcSubItemNumChars, 4, 0)
                  .MdcNumDecPlaces = VarToCOMP(MdcNumDecPlaces, 4, 0)

                  If Not MdcRetrievalTime Is Nothing Then
                     .MdcRetrievalTime = VBStrToHPStr(MdcRetrievalTime.PadRight(1), 1)
                  Else
                     .MdcRetrievalTime = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not Filler Is Nothing Then
                     .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                  Else
                     .Filler = VBStrToHPStr(Space(1), 1)
                  End If
                  If Not MdcAuditId Is Nothing Then
                     .MdcAuditId = VBStrToHPStr(MdcAuditId.PadRight(4), 4)
                  Else
                     .MdcAuditId = VBStrToHPStr(Space(4), 4)
                  End If

                  .MdcAuditDate = VBDateToCOMP(MdcAuditDate)

                  .MdcAuditTime = VarToCOMP(MdcAuditTime, 8, 0)

               End With

               ' As in the QDBI branch, sHPInt keeps this record's converted image after the call.
               AsString = sHPInt.AsString

               End If

         Catch ex As Exception
            MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
         End Try

      End Function


      ''' <summary>
      ''' Parses text in the chosen layout into a new M_DICTIONARY, using the same
      ''' trim-and-upper-case test on the format string as AsString. The parsed layout is also
      ''' stored in sHPInt or sQDBIInt as a side effect.
      ''' </summary>
      Public Shadows Function FromString(str As String, DataFormatString As String) As M_DICTIONARY
         Try
            ' DATA starts as a default M_DICTIONARY, so any field the chosen branch does not
            ' assign keeps its default. In the QDBI branch that applies to MdcDataSetType.
            Dim DATA As New M_DICTIONARY
            Dim tempstr As String = Trim(UCase(DataFormatString))
            If tempstr = "QDBI" Then
               ' The inner FromString returns a new layout value, which replaces the member's
               ' previous contents before the fields are read out.
               sQDBIInt = sQDBIInt.FromString(str)

               With sQDBIInt

                  DATA.MdcFieldName = HPStrToVBStr(.MdcFieldName)
                  DATA.MdcName = HPStrToVBStr(.MdcName)
                  DATA.MdcDataSet = HPStrToVBStr(.MdcDataSet)
                  DATA.MdcItemName = HPStrToVBStr(.MdcItemName)
                  DATA.MdcItemType = HPStrToVBStr(.MdcItemType)
                  DATA.MdcEditType = HPStrToVBStr(.MdcEditType)

                  ' These HP unsigned decoders mirror the encoders used in AsString's QDBI branch.
                  DATA.MdcItemLen = HPUnsignedNumToVar(.MdcItemLen, 0)
                  DATA.MdcSubItemStart = HPUnsignedNumToVar(.MdcSubItemStart, 0)
                  DATA.MdcSubItemNumChars = HPUnsignedNumToVar(.MdcSubItemNumChars, 0)
                  DATA.MdcNumDecPlaces = HPUnsignedNumToVar(.MdcNumDecPlaces, 0)

                  DATA.MdcRetrievalTime = HPStrToVBStr(.MdcRetrievalTime)

                  DATA.Filler = HPStrToVBStr(.Filler)

                  DATA.MdcAuditId = HPStrToVBStr(.MdcAuditId)
                  ' The audit date is decoded from its unsigned-number form back to a VB date,
                  ' matching VBDateToHPUnsignedNum on the write side.
                  DATA.MdcAuditDate = HPUnsignedNumToVBDate(.MdcAuditDate)
                  DATA.MdcAuditTime = HPUnsignedNumToVar(.MdcAuditTime, 0)

               End With

            Else
               ' Same replace-then-read step as the QDBI branch, but on the HPStruct image whose
               ' widths are declared above.
               sHPInt = sHPInt.FromString(str)

               With sHPInt

                  DATA.MdcFieldName = HPStrToVBStr(.MdcFieldName)
                  DATA.MdcName = HPStrToVBStr(.MdcName)
                  DATA.MdcDataSet = HPStrToVBStr(.MdcDataSet)
                  DATA.MdcDataSetType = HPStrToVBStr(.MdcDataSetType)
                  DATA.MdcItemName = HPStrToVBStr(.MdcItemName)
                  DATA.MdcItemType = HPStrToVBStr(.MdcItemType)
                  DATA.MdcEditType = HPStrToVBStr(.MdcEditType)

                  ' These COMP decoders mirror the VarToCOMP and VBDateToCOMP calls in AsString's
                  ' HP branch. Keep them paired when editing either side.
                  DATA.MdcItemLen = COMPToVar(.MdcItemLen, 0)
                  DATA.MdcSubItemStart = COMPToVar(.MdcSubItemStart, 0)
                  DATA.MdcSubItemNumChars = COMPToVar(.MdcSubItemNumChars, 0)
                  DATA.MdcNumDecPlaces = COMPToVar(.MdcNumDecPlaces, 0)

                  DATA.MdcRetrievalTime = HPStrToVBStr(.MdcRetrievalTime)

                  DATA.Filler = HPStrToVBStr(.Filler)

                  DATA.MdcAuditId = HPStrToVBStr(.MdcAuditId)
                  DATA.MdcAuditDate = COMPToVBDate(.MdcAuditDate)
                  DATA.MdcAuditTime = COMPToVar(.MdcAuditTime, 0)

               End With

            End If
            ' The caller gets DATA, a fresh value; this instance's own string fields are not
            ' changed by the parse.
            Return DATA
         Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
         End Try
      End Function


      Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
         ' The returned text is built from this instance's own fields; obj is not read.
         Return AsString(DataFormatString)
      End Function

      Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
         ' newobj is a structure, so assigning it to the interface variable boxes a copy. The
         ' caller therefore gets an object independent of this instance.
         Dim newobj As M_DICTIONARY, ret As TELTANORNetBase.IMasterfileRetriever
         newobj = FromString(str, DataFormatString)
         ret = newobj
         Return ret
      End Function
   End Structure

End Class
