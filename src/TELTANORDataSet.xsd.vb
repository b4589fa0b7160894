Option Strict Off
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class TELTANORDataSet
    Inherits System.Data.DataSet

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the component designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.DataTable1 = New System.Data.DataTable()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'DataTable1
        '
        Me.DataTable1.TableName = "Table1"
        Me.Tables.AddRange(New System.Data.DataTable() {Me.DataTable1})
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents DataTable1 As System.Data.DataTable
    Private _teltanorDataObject As LorroZo.TELTANORNetBase.IMasterfileRetriever
    Private _CurrentTableName As String
    Private DataName As String


    Public Sub New(ByRef teltanorObj As TELTANORNetBase.IMasterfileRetriever)
        MyBase.New()
        InitializeComponent()
        _teltanorDataObject = teltanorObj
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Let's us know which table is the active table.
    ''' </summary>
    Public Property TableName() As String
        Get
            Return _CurrentTableName
        End Get
        Set(ByVal value As String)
            _CurrentTableName = value
        End Set
    End Property

    ''' <summary>
    ''' Define the type of the TELTANOR Object.
    ''' </summary>
    Public Property TELTANORDataObjectName() As String
        Get
            Return DataName
        End Get
        Set(ByVal value As String)
            DataName = value
            ' Setting the name rebuilds the table at once. The name is stored first, so the
            ' not-found message reports the new value.
            CreateTableFromString(value)
        End Set
    End Property
    ''' <summary>
    ''' Creates the DataSet Table to open using a string that represents the Type of Data we want.  
    ''' for example, Company.Account is the concatenation of a Class Plus an inside class.  
    ''' This way we can have a generic way of defining our data type.
    ''' </summary>
    Private Sub CreateTableFromString(ByVal objectName As String)
        Dim found As Boolean
        Try

            Dim Types() As Type
            ' The assembly is loaded by its display name, and every type in it is scanned.
            Types = System.Reflection.Assembly.Load("VelraVel").GetTypes()

            ' A name without a dot leaves parts(1) out of range. The resulting exception is
            ' wrapped in TELTANORInvalidDataObjectException.
            Dim parts() As String = objectName.Split(".")

            For Each who As Type In Types
                If Not who Is Nothing Then
                    If Not who.ReflectedType Is Nothing Then
                        ' ReflectedType is set only for nested types, so only an inner class
                        ' matches. Both parts are upper-cased and compared case-sensitively,
                        ' so "Company.Account" matches a nested ACCOUNT inside COMPANY.
                        If who.ReflectedType.Name = parts(0).ToUpper AndAlso who.Name = parts(1).ToUpper Then
                            Dim rsObject As LorroZo.TELTANORNetBase.IMasterfileRetriever
                            ' A type that does not implement IMasterfileRetriever throws
                            ' InvalidCastException here, which is then wrapped.
                            rsObject = CType(Activator.CreateInstance(who), LorroZo.TELTANORNetBase.IMasterfileRetriever)
                            ' Overwrite is True, so setting the same name again replaces the
                            ' table named after the type.
                            TELTANORDataConverter(Of LorroZo.TELTANORNetBase.IMasterfileRetriever).GetEmptyDataSet(rsObject, who.Name, Me, True)
                            found = True
                            Exit For
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            'just throw the exception up to the caller
            Throw New LorroZo.TELTANORExceptions.TELTANORInvalidDataObjectException(ex)

        End Try

        ' Raised outside the Try, so this exception is not wrapped a second time.
        If TELTANORDataObjectName <> "" And found = False Then
            Throw New LorroZo.TELTANORExceptions.TELTANORInvalidDataObjectException("TELTANORDataType: " & TELTANORDataObjectName & " not found")
        End If
    End Sub
    ''' <summary>
    ''' Make sure an instance of the DataObject that implements the interface is geneated here.
    ''' </summary>
    Private Sub CreateTableFromString(ByVal objectIN As Object)
        Dim found As Boolean
        Try

            ' A Nothing argument throws NullReferenceException, which is wrapped below.
            Dim t As Type = objectIN.GetType
            If Not t Is Nothing Then
                ' Only nested types produce a table. Any other type falls through to the
                ' not-found check.
                If Not t.ReflectedType Is Nothing Then

                    TELTANORDataConverter(Of LorroZo.TELTANORNetBase.IMasterfileRetriever).GetEmptyDataSet(CType(objectIN, LorroZo.TELTANORNetBase.IMasterfileRetriever), t.Name, Me, True)
                    found = True
                End If
            End If
        Catch ex As Exception
            'just throw the exception up to the caller
            Throw New LorroZo.TELTANORExceptions.TELTANORInvalidDataObjectException(ex)

        End Try
        If TELTANORDataObjectName <> "" And found = False Then
            Throw New LorroZo.TELTANORExceptions.TELTANORInvalidDataObjectException("TELTANORDataType: " & TELTANORDataObjectName & " not found")
        End If
    End Sub
End Class
