Option Explicit On

''' <summary>Utility class used to generate datasets (tables) from classes</summary>
''' <typeparam name="T">Type of TELTANOR object that implements the right interface</typeparam>
Public Class TELTANORDataConverter(Of T)

    ''' <summary>Generates empty dataset. Result datset will contain only table structure and no data.</summary>
    ''' <param name="classToReflect">Instance of the class that implements the right interface</param>
    ''' <param name="tableName">Name of the table that will be created</param>
    ''' <returns>Dataset containing empty table</returns>
    Public Shared Function GetEmptyDataSet(classToReflect As T, tableName As String) As DataSet
        ' The runtime type of the instance sets the columns, not T, so a derived instance also
        ' contributes its own public fields. A Nothing argument throws here.
        Dim classType As Type = classToReflect.[GetType]()
        Dim result As DataSet = New DataSet()
        'Define new DataTable
        Dim dt As DataTable = New DataTable(tableName)
        'Loop thro all the public fields of T
        Dim isArray As Boolean
        ' GetFields() with no flags returns public fields only, both instance and Shared.
        ' Properties never become columns.
        For Each fi As System.Reflection.FieldInfo In classType.GetFields()
            isArray = False
            ' Passing False reads only attributes declared on this field. The result is an
            ' array of Attribute objects.
            Dim attributes As Array = System.Attribute.GetCustomAttributes(fi, False)
            If attributes.Length > 0 Then
                For i As Integer = 0 To attributes.Length - 1
                    ' The attribute is matched by the text of its full type name, because
                    ' ToString defaults to that name. An attribute with the same class name in
                    ' another namespace is not recognised.
                    If attributes(i).ToString = "LorroZo.Databases.ArraySizeAttribute" Then
                        isArray = True
                        ' ArraySize is read late-bound. The bound is inclusive, so an
                        ' ArraySize of 3 gives four columns, Name_0 through Name_3.
                        For c As Integer = 0 To CType(attributes(i).ArraySize, Integer)
                            ' The column takes the element type, mapped through
                            ' GetTypeForArray as in the filling overloads.
                            dt.Columns.Add(fi.Name & "_" & c.ToString(), GetTypeForArray(fi.FieldType))
                        Next
                    End If
                Next
            End If
            ' A tagged field gets only its numbered columns and no column under its plain
            ' name.
            If Not isArray Then

                'Get the name and type of the field
                dt.Columns.Add(fi.Name, fi.FieldType)
            End If

        Next
        result.Tables.Add(dt)
        Return result
    End Function

    ''' <summary>Generates filled dataset based on the information contained in the T objects</summary>
    ''' <param name="classToReflect">Array of instances of the class that implements the right interface</param>
    ''' <param name="tableName">Name of the table that will be created</param>
    ''' <returns>Dataset containing filled table</returns>
    Public Shared Function GetAndFillDataSet(classToReflect() As T, tableName As String) As DataSet

        ' The schema comes from the first element only. An empty array throws
        ' IndexOutOfRangeException, and every later element must be of that type or derive
        ' from it for GetValue to work.
        Dim classType As Type = classToReflect(0).[GetType]()
        Dim result As DataSet = New DataSet()
        'Define new DataTable
        Dim dt As DataTable = New DataTable(tableName)
        'Loop thro all the public fields of T
        Dim isArray As Boolean
        For Each fi As System.Reflection.FieldInfo In classType.GetFields()
            isArray = False

            Dim attributes As Array = System.Attribute.GetCustomAttributes(fi, False)
            If attributes.Length > 0 Then
                For i As Integer = 0 To attributes.Length - 1
                    If attributes(i).ToString = "LorroZo.Databases.ArraySizeAttribute" Then
                        isArray = True
                        For c As Integer = 0 To CType(attributes(i).ArraySize, Integer)
                            dt.Columns.Add(fi.Name & "_" & c.ToString(), GetTypeForArray(fi.FieldType))
                        Next
                    End If
                Next
            End If
            If Not isArray Then
                dt.Columns.Add(fi.Name, fi.FieldType)
            End If

        Next

        result.Tables.Add(dt)

        'At this point we have an empty dataset.  Now let's Fill it with data
        Dim ArraySize As Integer
        Dim x As Object
        ' xValue takes each element of the array in turn.
        Dim xValue As Object = Nothing
        For Each xValue In classToReflect

            Dim dr As DataRow = dt.NewRow()
            ' The row is attached to the table first, so each later assignment writes directly
            ' into the table.
            dt.Rows.Add(dr)

            'Loop thro each public field of the class
            For Each fi As Reflection.FieldInfo In classType.GetFields()

                ' A result of -1 is read as "no ArraySize attribute" and takes the scalar path.
                ArraySize = IsThisAnArray(fi)

                If ArraySize < 0 Then

                    x = fi.GetValue(xValue)
                    If x IsNot Nothing Then
                        ' Only String, DateTime and Decimal fields are copied. Fields of any
                        ' other type leave their column DBNull.
                        Select Case fi.FieldType.ToString
                            Case "System.String"
                                Try
                                    ' A bare Catch swallows any failure and leaves the cell
                                    ' DBNull.
                                    dr((fi.Name)) = x.ToString()
                                Catch
                                End Try
                            Case "System.DateTime"
                                Try
                                    ' CDate converts the boxed value directly. A failed
                                    ' conversion raises InvalidCastException and the cell
                                    ' stays DBNull. Any other exception propagates.
                                    dr((fi.Name)) = CDate(x)
                                Catch ex As InvalidCastException
                                End Try
                            Case "System.Decimal"
                                Try
                                    ' A value that overflows Decimal raises OverflowException,
                                    ' which is not caught here.
                                    dr((fi.Name)) = CDec(x.ToString())
                                Catch ex As InvalidCastException
                                End Try
                        End Select
                    End If
                Else
                    x = fi.GetValue(xValue)
                    ' Uses the same inclusive bound as the schema, so the field's array needs
                    ' at least ArraySize + 1 elements. A shorter array throws
                    ' IndexOutOfRangeException, and a Nothing array leaves its columns DBNull.
                    For i As Integer = 0 To If(x Is Nothing, -1, ArraySize)
                        If x(i) IsNot Nothing Then
                            Select Case fi.FieldType.ToString
                                ' Array fields are matched by their type name with the
                                ' brackets, for example "System.String[]".
                                Case "System.String[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = x(i).ToString()
                                    Catch
                                    End Try
                                Case "System.DateTime[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = CDate(x(i))
                                    Catch ex As InvalidCastException
                                    End Try
                                Case "System.Decimal[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = CDec(x(i).ToString())
                                    Catch ex As InvalidCastException
                                    End Try
                            End Select
                        End If
                    Next
                End If

            Next

        Next

        Return result

    End Function

    ''' <summary>Generates empty dataset. Result datset will contain only table structure and no data.
    ''' The existing dataset will be used as container for the result.</summary>
    ''' <param name="classToReflect">Instance of the class that implements the right interface</param>
    ''' <param name="tableName">Name of the table that will be created</param>
    ''' <param name="existingDataSet">Existing dataset, which will be used as base for the result</param>
    ''' <param name="overwrite">If a table with the same name already exists in the dataset and this flag is true then the table will be overwriten. Otherwise and exception will be raised.</param>
    ''' <returns>Dataset containing empty table</returns>
    Public Shared Function GetEmptyDataSet(classToReflect As T, tableName As String, ByRef existingDataSet As DataSet, overwrite As Boolean) As DataSet
        Dim classType As Type = classToReflect.[GetType]()
        Dim result As DataSet
        'Define new DataTable
        Dim dt As DataTable = New DataTable(tableName)

        ' result is the caller's own DataSet, not a copy, so the table is added to it in
        ' place.
        result = existingDataSet

        'Loop thro all the public fields of T
        Dim isArray As Boolean
        For Each fi As System.Reflection.FieldInfo In classType.GetFields()
            isArray = False
            Dim attributes As Array = System.Attribute.GetCustomAttributes(fi, False)
            If attributes.Length > 0 Then
                For i As Integer = 0 To attributes.Length - 1
                    If attributes(i).ToString = "LorroZo.Databases.ArraySizeAttribute" Then
                        isArray = True
                        For c As Integer = 0 To CType(attributes(i).ArraySize, Integer)
                            dt.Columns.Add(fi.Name & "_" & c.ToString(), GetTypeForArray(fi.FieldType))
                        Next
                    End If
                Next
            End If
            If Not isArray Then

                'Get the name and type of the field
                dt.Columns.Add(fi.Name, fi.FieldType)
            End If

        Next

        ' The new table is built before this check. When an exception is raised, the existing
        ' table is left untouched.
        If result.Tables.Contains(tableName) Then
            If overwrite Then
                ' The old table must be removed first, because a DataSet cannot hold two
                ' tables with the same name.
                result.Tables.Remove(tableName)
                result.Tables.Add(dt)
            Else
                ' A plain Exception is raised here, not a typed one.
                Throw New Exception("Table " & tableName & " already exist")
            End If
        Else
            result.Tables.Add(dt)
        End If

        Return result
    End Function

    ''' <summary>Generates filled dataset based on the information contained in the T objects.
    ''' The existing dataset will be used as container for the result.</summary>
    ''' <param name="classToReflect">Array of instances of the class that implements the right interface</param>
    ''' <param name="tableName">Name of the table that will be created</param>
    ''' <param name="existingDataSet">Existing dataset, which will be used as base for the result</param>
    ''' <param name="overwrite">If a table with the same name already exists in the dataset and this flag is true then the table will be overwriten. Otherwise and exception will be raised.</param>
    ''' <returns>Dataset containing filled table</returns>
    Public Shared Function GetAndFillDataSet(classToReflect() As T, tableName As String, ByRef existingDataSet As DataSet, overwrite As Boolean) As DataSet

        ' The same rules as the overload without a DataSet apply: an empty array throws, and
        ' the first element's type sets the schema.
        Dim classType As Type = classToReflect(0).[GetType]()
        Dim result As DataSet
        'Define new DataTable
        Dim dt As DataTable = New DataTable(tableName)

        result = existingDataSet

        'Loop thro all the public fields of T
        Dim isArray As Boolean
        For Each fi As System.Reflection.FieldInfo In classType.GetFields()
            isArray = False

            Dim attributes As Array = System.Attribute.GetCustomAttributes(fi, False)

            If attributes.Length > 0 Then
                For i As Integer = 0 To attributes.Length - 1
                    If attributes(i).ToString = "LorroZo.Databases.ArraySizeAttribute" Then
                        isArray = True
                        For c As Integer = 0 To CType(attributes(i).ArraySize, Integer)
                            dt.Columns.Add(fi.Name & "_" & c.ToString(), GetTypeForArray(fi.FieldType))
                        Next
                    End If
                Next
            End If

            If Not isArray Then
                dt.Columns.Add(fi.Name, fi.FieldType)
            End If

        Next

        'At this point we have an empty dataset.  Now let's Fill it with data
        Dim ArraySize As Integer
        Dim x As Object
        Dim xValue As Object = Nothing
        For Each xValue In classToReflect

            Dim dr As DataRow = dt.NewRow()
            dt.Rows.Add(dr)

            'Loop thro each public field of the class
            For Each fi As Reflection.FieldInfo In classType.GetFields()

                ArraySize = IsThisAnArray(fi)

                If ArraySize < 0 Then

                    x = fi.GetValue(xValue)
                    If x IsNot Nothing Then
                        Select Case fi.FieldType.ToString
                            Case "System.String"
                                Try
                                    dr((fi.Name)) = x.ToString()
                                Catch
                                End Try
                            Case "System.DateTime"
                                Try
                                    dr((fi.Name)) = CDate(x)
                                Catch ex As InvalidCastException
                                End Try
                            Case "System.Decimal"
                                Try
                                    dr((fi.Name)) = CDec(x.ToString())
                                Catch ex As InvalidCastException
                                End Try
                        End Select
                    End If
                Else
                    x = fi.GetValue(xValue)
                    For i As Integer = 0 To If(x Is Nothing, -1, ArraySize)
                        If x(i) IsNot Nothing Then
                            Select Case fi.FieldType.ToString
                                Case "System.String[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = x(i).ToString()
                                    Catch
                                    End Try
                                Case "System.DateTime[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = CDate(x(i))
                                    Catch ex As InvalidCastException
                                    End Try
                                Case "System.Decimal[]"
                                    Try
                                        dr((fi.Name & "_" & i.ToString())) = CDec(x(i).ToString())
                                    Catch ex As InvalidCastException
                                    End Try
                            End Select
                        End If
                    Next
                End If

            Next

        Next

        ' All rows are filled before the name check, so a clash with overwrite False discards
        ' that work.
        If result.Tables.Contains(tableName) Then
            If overwrite Then
                result.Tables.Remove(tableName)
                result.Tables.Add(dt)
            Else
                Throw New Exception("Table " & tableName & " already exist")
            End If
        Else
            result.Tables.Add(dt)
        End If

        Return result

    End Function

    ''' <summary>Utility method to check if a FiledInfo belongs to a class that has been tagged as array.</summary>
    ''' <param name="fiInfo">Field info of a given class element</param>
    ''' <returns>The size of the array</returns>
    Private Shared Function IsThisAnArray(ByRef fiInfo As System.Reflection.FieldInfo) As Integer


        ' Returns the size from the first matching attribute, or -1 when the field has none.
        Dim attributes As Array = System.Attribute.GetCustomAttributes(fiInfo, False)
        If attributes.Length > 0 Then
            For i As Integer = 0 To attributes.Length - 1
                If attributes(i).ToString = "LorroZo.Databases.ArraySizeAttribute" Then
                    Return CType(attributes(i).ArraySize, Integer)

                End If
            Next
        End If

        Return -1


    End Function

    ''' <summary>Utility function to convert an array type into the underlying scalar basic type</summary>
    ''' <param name="arrayType">The type of the array</param>
    ''' <returns>The scalar base type</returns>
    Private Shared Function GetTypeForArray(ByRef arrayType As Type) As Type
        ' Matching is on the short type name. Every other array type, such as Int32[], becomes
        ' a String column, and the fill loops never write to those columns.
        Select Case arrayType.Name
            Case "DateTime[]"
                Return GetType(DateTime)
            Case "Decimal[]"
                Return GetType(Decimal)
            Case Else
                Return GetType(String)
        End Select
    End Function

End Class
