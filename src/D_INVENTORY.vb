Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET
    Partial Public Structure D_INVENTORY
        Implements IMasterfileRetriever
        #Region " Data Fields "
        ''' <summary>
        ''' These three start as Nothing, Nothing and False unless the New(dummy) constructor runs.
        ''' Only that constructor creates Tag and ExtraData.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

#Region "Fields"
        ' DATAFILE RECORD       QFAINVO  DESIRED FILE NAME:   EXXXXX     
        ' Asset or Item Number                PIC XXX.                           
        ' Item/Asset number      PIC XXXXXXXXXX.                 
        ' This field contains one of the following:                                                                            
        ' The identification number of the LIN.                                                                                
        ' Sometimes the manufacturers will call this the Vehicle Identification 
        ' Number or VIN.  Or                                                                                                   
        ' The hull number on boats.  Or                                                                                       
        ' The aircraft number on planes.                                                                                      
        ' Category                           PIC XX.                               
        ' Practically unique, can be used for inventory set          PIC XXXXXX.            
        ' Inventory set for this record      PIC XXXXXX.            ' 7 6
        ' Data Tag Number                                                        
        ' The data tag number is a whole number between 0000000001 and 9999999999. (10 digits)
        '    05   B-LOCN        PIC X(8).
        'Bar Code Location     
        'This field contains the location alpha code for the activity identified by the company/activity code.                  
        ' This field contains the serial number of the assets.                                 
        ' 05   SI-NO           PIC X(20).
        ' This field contains the department code to which the fixed asset has been assigned.  
        ' 05   b-DEPARTMENT          PIC X(8).
        ' This field contains the building alpha code in which the fixed asset is located.    
        ' 05   b-BLDG                PIC X(8).
        ' This field contains the floor alpha code in which the fixed asset is located.        
        '05   b-FLOOR               PIC X(8).
        ' This field contains the room alpha code in which the fixed asset is located.         
        ' 05   b-ROOM                PIC X(8).
        ' This field identifies the location of the asset.   If removed for storage this field, 
        ' identifies the location where it was stored.  If removed beyond the records of the 
        ' county (i.e.: surplused or sold) this field shows the disposition of the asset.       
        '05   LOC-DESCRIPTOR        PIC X(30).
        ' Asset Description                   PIC X(30).        ' 30            
        'Disposition reason                  PIC XX.
        'Disposition date                    PIC 9(8).                                          
        ' Origin Category                    PIC XX.
        'inventory transfer set from         PIC X(6).
        ' Date Asset record created   
        ' not sure if this is maintained                PIC 9(8).
        ' time asset record was created                 PIC 9(8).
        ' who created record (USER ID)       PIC X(8).              
        ' screen, barcode, import                       PIC X(2).
        ' Last Change/update/delete date      PIC 9(8).                                  
        ' Last Change/update/delete time      PIC 9(8).                                  
        ' Last Change/update/delete by (user)                         
        ' name of last barcode file applied from.                      
        ' date of last barcode file process.                            
        ' time of last barcode file process.                            
        ' who processed last barcode file.                              
        ' Date Asset record was updated (last modified)                                          
        ' time asset record was updated.                         
        ' who updated record (USER ID)                  PIC X(8).
        'not sure how this is used.  is it dup of created or just last activity   
        ' screen, barcode, import                       PIC X(2).              
#End Region ' Fields
#Region " Storage Fields "

        ''' <summary>
        ''' A Structure cannot declare a parameterless Sub New, so this overload exists only to run
        ''' initialization, and dummy is never read. A D_INVENTORY made any other way has Tag and
        ''' ExtraData set to Nothing, and ExtraData must then be created before items are added.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the byte width of one stored record in the named layout, taken from the
        ''' marshaling attributes of that layout, not from the string fields of this structure. Any
        ''' value that is not "QDBI" after trimming and upper-casing, Nothing included, gets the
        ''' HPStruct width.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The ApplicationException that
                    ' follows keeps only the text of the original error.
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region 'Storage Fields
        #End Region 'Data Fields
    End Structure
End Class
