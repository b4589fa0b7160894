' Converts a message-library record between its in-memory fields and a fixed-width character image
' in one of two layouts: "QDBI", or a default layout used for any other format string. AsString
' fills the matching layout member (sQDBIInt or sHPInt) field by field, padding each string and
' converting the audit date and time through QSSHPNET, then returns that layout's own string.
' FromString runs the other way: it parses the text into the same layout member and copies
' converted fields into a new D_MSG_LIBRARY. The IMasterfileRetriever methods ObjectToString and
' StringToObject simply route to these two, and every failure shows a message box and is rethrown
' as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class GLDSYS

#Region "D_MSG_LIBRARY"
  '------------------------------------------------------------------------------------------
  ' Revision History (Top is most recent):
  '
  ' 3.1(01) First release of this software library code.
  '
  ' 7.2(08) In function ObjectToString: Removed code to test parameter obj to ensure it
  '         is derived from this class.  There was a problem with finding a type
  '         for COPYLET (or PROGLET) so the test was being skipped for deriving classes.
  '         MAJOR CHANGE.
  '------------------------------------------------------------------------------------------
  Partial Public Structure D_MSG_LIBRARY : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Declare Variables"
#End Region

#Region "AsString, FromString, ObjectToString, StringToObject"

#Region "AsString"
    ''' <summary>
    ''' The format name is trimmed and upper-cased before the test, so " qdbi " and "QDBI" both pick
    ''' the QDBI layout, while anything else, including an empty string, falls to the default
    ''' layout.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      ' * Converts this object to a HP3000 character representation.

      Dim WorkFormat As String = Trim(UCase(DataFormatString))
      If WorkFormat = "QDBI" Then
        Try


          ' Each string field is null-tested first: Nothing is written as blanks of the field's
          ' width, and a shorter value is right-padded with spaces (MsgType "A" becomes "A ")
          ' before conversion.
          With sQDBIInt
            If MsgDist IsNot Nothing Then
              ' In the QDBI layout MsgDist goes through InflateString with width 3 and "0",
              ' whereas the default layout stores it as a 2-character string; FromString reverses
              ' this with DeflateString to width 2.
              .MsgDist = QSSHPNET.InflateString(MsgDist.PadRight(3), 3, "0", False)
            Else
              .MsgDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
            End If
            If MsgType IsNot Nothing Then
              .MsgType = QSSHPNET.VBStrToHPStr(MsgType.PadRight(2), 2)
            Else
              .MsgType = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgId IsNot Nothing Then
              .MsgId = QSSHPNET.VBStrToHPStr(MsgId.PadRight(8), 8)
            Else
              .MsgId = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            ' MsgTxt is read at indexes 0 through 9 into MsgTxt_1 to MsgTxt_10, so the array must
            ' exist and hold at least ten entries; a Nothing or shorter array throws here and ends
            ' up in the Catch below.
            If MsgTxt(0) IsNot Nothing Then
              .MsgTxt_1 = QSSHPNET.VBStrToHPStr(MsgTxt(0).PadRight(60), 60)
            Else
              .MsgTxt_1 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(1) IsNot Nothing Then
              .MsgTxt_2 = QSSHPNET.VBStrToHPStr(MsgTxt(1).PadRight(60), 60)
            Else
              .MsgTxt_2 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(2) IsNot Nothing Then
              .MsgTxt_3 = QSSHPNET.VBStrToHPStr(MsgTxt(2).PadRight(60), 60)
            Else
              .MsgTxt_3 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(3) IsNot Nothing Then
              .MsgTxt_4 = QSSHPNET.VBStrToHPStr(MsgTxt(3).PadRight(60), 60)
            Else
              .MsgTxt_4 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(4) IsNot Nothing Then
              .MsgTxt_5 = QSSHPNET.VBStrToHPStr(MsgTxt(4).PadRight(60), 60)
            Else
              .MsgTxt_5 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(5) IsNot Nothing Then
              .MsgTxt_6 = QSSHPNET.VBStrToHPStr(MsgTxt(5).PadRight(60), 60)
            Else
              .MsgTxt_6 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(6) IsNot Nothing Then
              .MsgTxt_7 = QSSHPNET.VBStrToHPStr(MsgTxt(6).PadRight(60), 60)
            Else
              .MsgTxt_7 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(7) IsNot Nothing Then
              .MsgTxt_8 = QSSHPNET.VBStrToHPStr(MsgTxt(7).PadRight(60), 60)
            Else
              .MsgTxt_8 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(8) IsNot Nothing Then
              .MsgTxt_9 = QSSHPNET.VBStrToHPStr(MsgTxt(8).PadRight(60), 60)
            Else
              .MsgTxt_9 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(9) IsNot Nothing Then
              .MsgTxt_10 = QSSHPNET.VBStrToHPStr(MsgTxt(9).PadRight(60), 60)
            Else
              .MsgTxt_10 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            ' The audit date is converted without a Nothing test; QDBI stores it as an HP unsigned
            ' number, while the default branch uses COMP at the matching step.
            .MsgAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MsgAuditDate)
            ' The QDBI layout keeps eight characters of MsgAuditId, while the default layout keeps
            ' only four.
            If MsgAuditId IsNot Nothing Then
              .MsgAuditId = QSSHPNET.VBStrToHPStr(MsgAuditId.PadRight(8), 8)
            Else
              .MsgAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            ' The audit time is passed with the arguments 8 and 0 in both layouts; only the target
            ' encoding differs, unsigned number here and COMP in the default branch.
            .MsgAuditTime = QSSHPNET.VarToHPUnsignedNum(MsgAuditTime, 8, 0)
            ' The returned text comes from the layout member itself, and that member keeps these
            ' converted values after the call returns.
            Return sQDBIInt.AsString
          End With
        Catch ex As Exception
          ' A failure first shows a modal message box and then throws a new ApplicationException
          ' whose text carries the original message and stack trace, so callers see both a dialog
          ' and an exception.
          MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try


          ' The default layout also writes MsgRefDist, MsgTypeCode and MsgDiNo as 2-character
          ' fields, which the QDBI layout has no room for.
          With sHPInt
            If MsgDist IsNot Nothing Then
              .MsgDist = QSSHPNET.VBStrToHPStr(MsgDist.PadRight(2), 2)
            Else
              .MsgDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgType IsNot Nothing Then
              .MsgType = QSSHPNET.VBStrToHPStr(MsgType.PadRight(2), 2)
            Else
              .MsgType = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgId IsNot Nothing Then
              .MsgId = QSSHPNET.VBStrToHPStr(MsgId.PadRight(8), 8)
            Else
              .MsgId = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            If MsgRefDist IsNot Nothing Then
              .MsgRefDist = QSSHPNET.VBStrToHPStr(MsgRefDist.PadRight(2), 2)
            Else
              .MsgRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgTypeCode IsNot Nothing Then
              .MsgTypeCode = QSSHPNET.VBStrToHPStr(MsgTypeCode.PadRight(2), 2)
            Else
              .MsgTypeCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgDiNo IsNot Nothing Then
              .MsgDiNo = QSSHPNET.VBStrToHPStr(MsgDiNo.PadRight(2), 2)
            Else
              .MsgDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If MsgTxt(0) IsNot Nothing Then
              .MsgTxt_1 = QSSHPNET.VBStrToHPStr(MsgTxt(0).PadRight(60), 60)
            Else
              .MsgTxt_1 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(1) IsNot Nothing Then
              .MsgTxt_2 = QSSHPNET.VBStrToHPStr(MsgTxt(1).PadRight(60), 60)
            Else
              .MsgTxt_2 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(2) IsNot Nothing Then
              .MsgTxt_3 = QSSHPNET.VBStrToHPStr(MsgTxt(2).PadRight(60), 60)
            Else
              .MsgTxt_3 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(3) IsNot Nothing Then
              .MsgTxt_4 = QSSHPNET.VBStrToHPStr(MsgTxt(3).PadRight(60), 60)
            Else
              .MsgTxt_4 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(4) IsNot Nothing Then
              .MsgTxt_5 = QSSHPNET.VBStrToHPStr(MsgTxt(4).PadRight(60), 60)
            Else
              .MsgTxt_5 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(5) IsNot Nothing Then
              .MsgTxt_6 = QSSHPNET.VBStrToHPStr(MsgTxt(5).PadRight(60), 60)
            Else
              .MsgTxt_6 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(6) IsNot Nothing Then
              .MsgTxt_7 = QSSHPNET.VBStrToHPStr(MsgTxt(6).PadRight(60), 60)
            Else
              .MsgTxt_7 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(7) IsNot Nothing Then
              .MsgTxt_8 = QSSHPNET.VBStrToHPStr(MsgTxt(7).PadRight(60), 60)
            Else
              .MsgTxt_8 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(8) IsNot Nothing Then
              .MsgTxt_9 = QSSHPNET.VBStrToHPStr(MsgTxt(8).PadRight(60), 60)
            Else
              .MsgTxt_9 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            If MsgTxt(9) IsNot Nothing Then
              .MsgTxt_10 = QSSHPNET.VBStrToHPStr(MsgTxt(9).PadRight(60), 60)
            Else
              .MsgTxt_10 = QSSHPNET.VBStrToHPStr(Space(60), 60)
            End If
            ' COMP encoding is used here for the date; FromString decodes it with COMPToVBDate, so
            ' both sides must keep the same pairing.
            .MsgAuditDate = QSSHPNET.VBDateToCOMP(MsgAuditDate)
            If MsgAuditId IsNot Nothing Then
              ' Only the first four characters' width is padded to here, unlike the eight used by
              ' the QDBI branch.
              .MsgAuditId = QSSHPNET.VBStrToHPStr(MsgAuditId.PadRight(4), 4)
            Else
              .MsgAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            .MsgAuditTime = QSSHPNET.VarToCOMP(MsgAuditTime, 8, 0)
            ' As in the QDBI branch, the result is the layout member's own string image.
            Return sHPInt.AsString
          End With
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function
#End Region

#Region "FromString"
    ''' <summary>
    ''' Builds and returns a new record rather than filling the receiver; the receiver's data fields
    ''' stay as they were, though the layout member used for parsing is overwritten.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As D_MSG_LIBRARY
      ' Converts a character representation to a 
      ' D_MSG_LIBRARY.

      Try
        ' Every field of Obj is assigned below on either branch; writing into Obj.MsgTxt depends
        ' on this constructor leaving an array of at least ten elements, otherwise the assignment
        ' throws and is caught below.
        Dim Obj As New D_MSG_LIBRARY(Nothing)
        Dim WorkFormat As String = Trim(UCase(DataFormatString))
        ' The format test matches AsString, so text must be parsed with the same format name that
        ' produced it, or fields are read at the wrong widths.
        If WorkFormat = "QDBI" Then
          ' Move data from string.
          sQDBIInt = sQDBIInt.FromString(str)
          ' Now, move data to object.
          Obj.MsgDist = QSSHPNET.DeflateString(New String(sQDBIInt.MsgDist), 2, "0", True)
          ' MsgType and MsgId are converted from their fixed-width HP form with HPStrToVBStr, the
          ' inverse of the padding done in AsString.
          Obj.MsgType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgType))
          Obj.MsgId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgId))
          ' The QDBI layout has no reference distribution, type code or number fields, so
          ' MsgRefDist and MsgDiNo are both filled from the stored MsgDist and MsgTypeCode from
          ' MsgType; after a QDBI round trip these three always equal those sources.
          Obj.MsgRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.MsgDist), 2, "0", True)
          Obj.MsgTypeCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgType))
          Obj.MsgDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MsgDist), 2, "0", True)
          Obj.MsgTxt(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_1))
          Obj.MsgTxt(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_2))
          Obj.MsgTxt(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_3))
          Obj.MsgTxt(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_4))
          Obj.MsgTxt(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_5))
          Obj.MsgTxt(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_6))
          Obj.MsgTxt(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_7))
          Obj.MsgTxt(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_8))
          Obj.MsgTxt(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_9))
          Obj.MsgTxt(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgTxt_10))
          ' Date and time are decoded from the unsigned-number form written by the QDBI branch of
          ' AsString, with 0 passed to the time conversion.
          Obj.MsgAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MsgAuditDate))
          Obj.MsgAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgAuditId))
          Obj.MsgAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsgAuditTime), 0)
        Else
          ' Move data from string.
          sHPInt = sHPInt.FromString(str)
          ' Now, move data to object.
          Obj.MsgDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgDist))
          Obj.MsgType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgType))
          Obj.MsgId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgId))
          ' Unlike the QDBI branch, the default layout stores MsgRefDist, MsgTypeCode and MsgDiNo
          ' separately, so each round-trips on its own.
          Obj.MsgRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgRefDist))
          Obj.MsgTypeCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTypeCode))
          Obj.MsgDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgDiNo))
          Obj.MsgTxt(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_1))
          Obj.MsgTxt(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_2))
          Obj.MsgTxt(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_3))
          Obj.MsgTxt(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_4))
          Obj.MsgTxt(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_5))
          Obj.MsgTxt(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_6))
          Obj.MsgTxt(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_7))
          Obj.MsgTxt(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_8))
          Obj.MsgTxt(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_9))
          Obj.MsgTxt(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgTxt_10))
          ' The COMP decoders mirror VBDateToCOMP and VarToCOMP used by AsString for this layout.
          Obj.MsgAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MsgAuditDate))
          Obj.MsgAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgAuditId))
          Obj.MsgAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MsgAuditTime), 0)
        End If
        ' Obj is a structure, so the caller receives a copy of it.
        Return Obj
      Catch ex As Exception
        ' Errors are reported like AsString's: a message box, then an ApplicationException with
        ' the original message and stack trace in its text.
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
#End Region


#Region "ObjectToString"
    ''' <summary>
    ''' The obj argument is never read: the result is always this instance's AsString output for the
    ''' given format, so the method must be called on the record to be converted.
    ''' </summary>
    Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function


#End Region

#Region "StringToObject"
    ''' <summary>
    ''' The D_MSG_LIBRARY returned by FromString is a structure, so returning it as
    ''' IMasterfileRetriever boxes a copy; changes made through the interface do not reach any other
    ''' copy.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function


#End Region

#End Region

  End Structure
#End Region

End Class
