Option Strict Off
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

    Partial Public Structure M_PAY_BATCH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' GetSize measures the shared HPStruct and QDBIStruct instances, not this structure, so
        ''' these bookkeeping fields do not change the reported record length.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean


            '	  * 806* '    This field will contain the date the record was entered by the user.
            '	   *313* '    This field will contain the date of the batch release.
            '	  *1123* '    This field will contain the date th batch was released to transmittal.
            '	  * 382* '    This field will contain the date the file processing was completed.
            '	   *149* '    This field will contain the date of the latest record modification.

            '	  * 778* '    This field will contain the time the batch was opened keyed by the
            '	   *149*                     '    user.                                     '
            '	  * 986* '    This field will contain the time record was modified.  This
            '	  *1123* '    occurs when the batch is completed User Data entry.

            '	  * 800* '    This field will contain the ID of the user opening this batch.       '
            '	  *1123* '    This field will contain the ID of the user releasing this batch      '
            '	  * 780* '    This field will contain the ID of the user processing this batch.    '
            '	  * 804* '    This field will contain the ID of the user who last modified this
            '	  * 987* '    record.
            '    **************************************************************************       '

        ''' <summary>
        ''' These shared instances exist only so Marshal.SizeOf has a value to measure. One pair
        ''' serves every M_PAY_BATCH.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        '
        Private Shared sQDBIInt As New QDBIStruct()
        '
        Public Sub New(ByVal dummy As String)
            ' A structure cannot declare its own parameterless constructor, so the dummy argument
            ' is what runs this setup. A value made by New M_PAY_BATCH or Nothing leaves Tag and
            ' ExtraData as Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Structure methods"
        ''' <summary>
        ''' Only "QDBI", after trimming and upper-casing, selects the QDBI layout. Every other
        ''' value, Nothing included, gets the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The box is shown before the throw. The new exception carries only the text,
                    ' not the original as InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
#End Region

    End Structure

End Class
