' Converts D_ACTUALS records to and from fixed-width text in one of two layouts. The layout is
' chosen by a format name that is trimmed and uppercased: "QDBI" selects the QDBI layout and any
' other name selects the HP layout. Writing copies each field into the shared staging value for
' that layout (sQDBIInt or sHPInt), padding text and encoding numbers and dates, then marshals
' that value to bytes and a string. Reading pads the text, marshals it back into the staging
' value, and decodes each field into a new D_ACTUALS. GetSize reports each layout's record length,
' and ObjectToString and StringToObject expose the pair through IMasterfileRetriever.
Imports System.Runtime.InteropServices

Partial Public Class BDEVOL

    'Version 2.0


  Partial Public Structure D_ACTUALS
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    Partial Private Structure HPStruct
      ''' <summary>
      ''' Fields are marshaled in declaration order as inline char arrays, so this order and each
      ''' SizeConst define the HP record layout. The widths add up to 130 chars, and the public
      ''' AsString pads every value to exactly its field's width.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend DiNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend YrNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend Model As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
      Friend Acctclass As Char()
      ''' <summary>
      ''' DiNo2, YrNo2 and Acctclass2, then DiNo3, YrNo3 and Model3, form a second and third key
      ''' group. On the QDBI read path these groups are filled by copying the first group.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend DiNo2 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend YrNo2 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
      Friend Acctclass2 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend DiNo3 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend YrNo3 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
      Friend Model3 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
      Friend Status1 As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
      Friend Status2 As Char()
      ''' <summary>
      ''' Amount, Fte, AuditDate and AuditTime hold encoded values produced by the COMP3 and COMP
      ''' converters, not readable text.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
      Friend Amount As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
      Friend Fte As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
      Friend SourceId As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
      Friend AuditId As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
      Friend AuditDate As Char()
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
      Friend AuditTime As Char()

      ''' <summary>
      ''' Marshals the structure into unmanaged memory, copies the raw bytes out and hands them to
      ''' ByteArrayToString, so the result holds each field's chars back to back in declaration
      ''' order.
      ''' </summary>
      Friend Function AsString() As String

        Try

          Dim tSize As Integer = Marshal.SizeOf(Me)
          ' The buffer is sized from the same marshaled size as the allocation, so Marshal.Copy
          ' reads exactly one record.
          Dim bytearray(Marshal.SizeOf(Me) - 1) As Byte
          Dim structureptr As IntPtr = New IntPtr
          structureptr = Marshal.AllocHGlobal(tSize)
          Try
            ' The copy has to run before the Finally frees the block, and the Finally still
            ' releases it if StructureToPtr or Copy throws.
            Marshal.StructureToPtr(Me, structureptr, True)
            Marshal.Copy(structureptr, bytearray, 0, tSize)
          Finally
            Marshal.FreeHGlobal(structureptr)
          End Try
          AsString = ByteArrayToString(bytearray)

        Catch ex As Exception
          ' The error is shown in a message box and then thrown as a new ApplicationException that
          ' carries the same message and stack trace as text; the original exception is not
          ' attached as InnerException.
          MsgBox("Error in Internal AsString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' A str shorter than one full record is first padded with spaces to the record length,
      ''' because PtrToStructure reads a whole structure from the ANSI copy of the string.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct

        Try

          ' tSize is the marshaled record length, which is the minimum length the input is padded
          ' to.
          Dim tSize As Integer = Marshal.SizeOf(Me)
          Dim structureptr As IntPtr = New IntPtr
          ' PadRight never shortens, so a longer string is passed whole and PtrToStructure reads
          ' only one record's worth from its start. A Nothing str is passed on unpadded.
          structureptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))
          ' Me supplies only the type here. PtrToStructure builds a new value from the string and
          ' leaves Me unchanged.
          Dim result = Marshal.PtrToStructure(structureptr, Me.GetType)
          Marshal.FreeHGlobal(structureptr)
          ' Because the parsed record is only returned, callers assign it back, as the public
          ' FromString does with its staging value.
          FromString = CType(result, HPStruct)

        Catch ex As Exception
          MsgBox("Error in Internal FromString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

    End Structure


    ''' <summary>
    ''' The format name is trimmed and uppercased before it is compared, as in AsString and
    ''' FromString, so a caller passing " qdbi " gets the QDBI size here as well.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

      ' Any name other than QDBI, including an empty one, falls to the HP branch, the same split
      ' the instance methods use.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          ' A Shared method can read sQDBIInt and sHPInt, so both are shared fields used by every
          ' D_ACTUALS value. The size is the marshaled length of the QDBI staging value.
          GetSize = Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI." &
                 "  Class>BDEVOL and structure>D_ACTUALS." &
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI." &
                  "  Class>BDEVOL and structure>D_ACTUALS." &
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' For the HP layout this is the marshaled length of sHPInt, the same value
          ' HPStruct.FromString pads its input to.
          GetSize = Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE." &
                  "  Class>BDEVOL and structure>D_ACTUALS." &
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE." &
                  "  Class>BDEVOL and structure>D_ACTUALS." &
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If

    End Function

    ''' <summary>
    ''' Every call overwrites the shared staging value for the chosen layout and then serializes it,
    ''' so the output depends only on the fields set in this call.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

      Dim aDataFormatString = Trim(UCase(DataFormatString))

      If aDataFormatString = "QDBI" Then

        Try

          ' Only the first key group, the status flags, the numbers and the audit fields are
          ' written here. DiNo2, YrNo2, Acctclass2, DiNo3, YrNo3 and Model3 are not read on the
          ' QDBI path.
          With sQDBIInt
            If DiNo IsNot Nothing Then
              ' DiNo is widened to 3 with InflateString and fill "0". The read side narrows it
              ' back with DeflateString to width 2 and the same fill, so both calls have to keep
              ' matching widths and fill.
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
            Else
              ' A Nothing field is replaced by blanks of the target width, so the staging field is
              ' still overwritten and no value is left over from an earlier call.
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
            End If
            If YrNo IsNot Nothing Then
              ' The year is written with VBStrToQDBIYear at width 4 with "XXXX". The read side
              ' uses QDBIYearToVBStr with "XX".
              .YrNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
            Else
              .YrNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
            End If
            If Model IsNot Nothing Then
              .Model = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2), Char())
            Else
              .Model = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Acctclass IsNot Nothing Then
              ' Acctclass is 50 wide in the QDBI layout but 40 in the HP layout.
              .Acctclass = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50), Char())
            Else
              .Acctclass = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
            End If
            If Status1 IsNot Nothing Then
              .Status1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1), Char())
            Else
              .Status1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
            End If
            If Status2 IsNot Nothing Then
              .Status2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1), Char())
            Else
              .Status2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
            End If
            ' Amount and Fte are passed without a Nothing check, with the same digit arguments
            ' (13, 2 and 3, 4) as the HP path. On reading, QDBISignedNumToVar is given only the
            ' decimal count.
            .Amount = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Amount, 13, 2), Char())
            .Fte = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fte, 3, 4), Char())
            If SourceId IsNot Nothing Then
              .SourceId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8), Char())
            Else
              .SourceId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
            End If
            If AuditId IsNot Nothing Then
              ' AuditId is 8 wide in the QDBI layout but only 4 in the HP layout.
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
            Else
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
            End If
            ' The audit date and time are written with the HP unsigned-number converters, which
            ' are also used to read them back on the QDBI path.
            .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
            .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
          End With

          ' Marshals the just-filled staging value. An error inside it has already shown its own
          ' message box before the Catch below shows a second one.
          AsString = sQDBIInt.AsString

        Catch ex As Exception
          MsgBox("Error in public AsString." & _
                 "  Class>BDEVOL and structure>D_ACTUALS." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      Else

        Try

          ' Each width passed below equals the SizeConst of the matching HPStruct field, so the
          ' padded and encoded values line up with the marshaled layout.
          With sHPInt
            If DiNo IsNot Nothing Then
              ' PadRight guarantees at least the field width but never shortens, so a longer value
              ' reaches VBStrToHPStr at full length.
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
            Else
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If YrNo IsNot Nothing Then
              .YrNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
            Else
              .YrNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Model IsNot Nothing Then
              .Model = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2), Char())
            Else
              .Model = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Acctclass IsNot Nothing Then
              .Acctclass = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40), Char())
            Else
              .Acctclass = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
            End If
            If DiNo2 IsNot Nothing Then
              .DiNo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2), Char())
            Else
              .DiNo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If YrNo2 IsNot Nothing Then
              .YrNo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2), Char())
            Else
              .YrNo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Acctclass2 IsNot Nothing Then
              .Acctclass2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(40), 40), Char())
            Else
              .Acctclass2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
            End If
            If DiNo3 IsNot Nothing Then
              .DiNo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo3.PadRight(2), 2), Char())
            Else
              .DiNo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If YrNo3 IsNot Nothing Then
              .YrNo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo3.PadRight(2), 2), Char())
            Else
              .YrNo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Model3 IsNot Nothing Then
              .Model3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Model3.PadRight(2), 2), Char())
            Else
              .Model3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If Status1 IsNot Nothing Then
              .Status1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1), Char())
            Else
              .Status1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
            End If
            If Status2 IsNot Nothing Then
              .Status2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1), Char())
            Else
              .Status2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
            End If
            ' As packed decimal, 13 integer and 2 decimal digits make 15 digits, and with a sign
            ' nibble that is 16 nibbles, the 8 chars of Amount. Likewise 3 + 4 digits plus a sign
            ' give 8 nibbles, the 4 chars of Fte.
            .Amount = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Amount, 13, 2), Char())
            .Fte = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Fte, 3, 4), Char())
            If SourceId IsNot Nothing Then
              .SourceId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8), Char())
            Else
              .SourceId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
            End If
            If AuditId IsNot Nothing Then
              ' AuditId is padded to 4, matching its HPStruct width.
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
            Else
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
            End If
            ' AuditDate and AuditTime are encoded with the COMP converters into their 4-char
            ' fields, and COMPToVBDate and COMPToVar decode them on reading.
            .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate), Char())
            .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
          End With

          ' Serializes sHPInt through HPStruct.AsString, so the result is one record of the HP
          ' layout.
          AsString = sHPInt.AsString

        Catch ex As Exception
          MsgBox("Error in public AsString." & _
                 "  Class>BDEVOL and structure>D_ACTUALS." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString." & _
                  "  Class>BDEVOL and structure>D_ACTUALS." & _
                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try


      End If

    End Function

    ''' <summary>
    ''' Returns a new D_ACTUALS. The fields of Me are not changed, but the shared staging value for
    ''' the chosen layout is overwritten by the parsed record.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACTUALS

      Try

        Dim retval As New D_ACTUALS
        Dim aDataFormatString = Trim(UCase(DataFormatString))

        If aDataFormatString = "QDBI" Then

          ' The staging value's FromString returns a fresh parse, which replaces sQDBIInt before
          ' any field is decoded from it.
          sQDBIInt = sQDBIInt.FromString(str)
          With retval
            ' Reverses the width-3 InflateString from AsString, narrowing DiNo to 2 with fill "0".
            .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            .Model = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Model)
            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass)
            ' The QDBI layout has no second or third key group, so DiNo2, YrNo2, Acctclass2,
            ' DiNo3, YrNo3 and Model3 are copies of the first group's values.
            .DiNo2 = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            .YrNo2 = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            .Acctclass2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass)
            .DiNo3 = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            .YrNo3 = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            .Model3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Model)
            .Status1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Status1)
            .Status2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Status2)
            ' Only the decimal places (2 for Amount, 4 for Fte) are given here; the digit counts
            ' used on writing are not passed.
            .Amount = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount, 2)
            .Fte = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fte, 4)
            .SourceId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SourceId)
            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
            ' The audit date and time are decoded with the HP unsigned-number converters, the
            ' counterparts of those used when writing.
            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
          End With

        Else


          ' The input is padded to the HPStruct length and marshaled into a new value, which
          ' replaces sHPInt.
          sHPInt = sHPInt.FromString(str)
          With retval
            .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
            .Model = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Model)
            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass)
            .DiNo2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNo2)
            .YrNo2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNo2)
            .Acctclass2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass2)
            .DiNo3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNo3)
            .YrNo3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNo3)
            .Model3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Model3)
            .Status1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Status1)
            .Status2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Status2)
            ' COMP3ToVar gets the same digit and decimal counts (13, 2 and 3, 4) that VarToCOMP3
            ' used on writing, so the packed widths agree in both directions.
            .Amount = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount, 13, 2)
            .Fte = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Fte, 3, 4)
            .SourceId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SourceId)
            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
            ' The date and time are decoded by the COMP counterparts of VBDateToCOMP and
            ' VarToCOMP.
            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
          End With

        End If

        ' retval started as a new D_ACTUALS, so the read path assigns every field.
        FromString = retval

      Catch ex As Exception
        ' Like the other handlers, this reports and rethrows; an error from the staging FromString
        ' arrives here already wrapped and shown once.
        MsgBox("Error in Public FromString." & _
                "  Class>BDEVOL and structure>D_ACTUALS." & _
                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New System.ApplicationException("Error in Public FromString." & _
                "  Class>BDEVOL and structure>D_ACTUALS." & _
                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' The obj argument is not read. The current value is serialized through AsString.
    ''' </summary>
    Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString

      ObjectToString = AsString(DataFormatString)

    End Function

    ''' <summary>
    ''' The parsed D_ACTUALS is boxed and returned as IMasterfileRetriever, so callers convert it
    ''' back to read its fields.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject

      StringToObject = FromString(str, DataFormatString)

    End Function

  End Structure

End Class
