Imports System.Security.Principal
Imports Microsoft.Data.Sqlite
''' <summary>
''' Every function has the same shape: build the SQL text, create a SqliteCommand on
''' sqlDBConnection, read every row, then keep either the last row's value or a list of all rows.
''' When several rows match a single-value lookup, the value from the last row read is the one
''' returned, and with no ORDER BY that row is whichever SQLite yields last.
''' </summary>
Module SelectRecords


#Region "Select_ID"

    ''' <summary>
    ''' Returns the highest IDInventory stored so far, not a new one. MAX over an empty table still
    ''' yields exactly one row holding NULL, and the IsDBNull test turns that into 0, so an empty
    ''' database and a failed query both give 0.
    ''' </summary>
    Public Function GetIDInventory() As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT MAX(IDInventory) "
            strSQL += "FROM Inventory; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            ' MAX without GROUP BY always produces a single row, so the loop body runs once.
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                If sRead.IsDBNull(0) Then
                    intResult = 0
                Else
                    intResult = sRead.GetInt32(0)
                End If
            End While

        Catch ex As Exception
            ' The exception is logged with the current method's name, and control falls through to
            ' the Return, so the caller gets the initial 0 rather than an error; callers cannot
            ' tell a failure from an empty table.
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Returns the largest IDForest over all inventories, because the query has no inventory
    ''' filter. A failed query or read returns 0 after logging.
    ''' </summary>
    Public Function GetIDForest() As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT MAX(IDForest) "
            strSQL += "FROM Forest; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Returns the largest IDDomain over every forest and inventory, with the same 0-on-error
    ''' behaviour as the other MAX lookups.
    ''' </summary>
    Public Function GetIDDomain() As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT MAX(IDDomain) "
            strSQL += "FROM Domain; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Looks up a domain by exact, case-sensitive name, but only inside the forest held in the
    ''' shared lngIDForest, so the same name stored under another forest is not matched. No match
    ''' gives 0, which lets the caller tell a domain that is not stored yet from a known one.
    ''' </summary>
    Public Function GetDomainIDByDomainName(strDomainName As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try
            ' Generating SQLite query string
            strSQL = "SELECT IDDomain "
            strSQL += "FROM Domain "
            ' lngIDForest must hold the current forest's ID before this call; the number is
            ' written into the SQL text as digits, while the name goes through a parameter.
            strSQL += "WHERE IDForest = " & lngIDForest.ToString & " AND DomainName = @DomainName;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            ' Nothing is replaced by an empty string so that the parameter always carries a value;
            ' a missing value would make the command fail when executed.
            sqLiteCmd.Parameters.AddWithValue("@DomainName", If(strDomainName, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Finds a domain controller by exact name inside the domain given as an argument rather than a
    ''' shared variable. The result is 0 when no controller of that name is stored under that
    ''' domain.
    ''' </summary>
    Public Function GetIDDomainControler(lngDomainIDToInventory As Long, strLocalDomainControllerName As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT IDDomainController "
            strSQL += "FROM DomainController "
            strSQL += "WHERE IDDomain=" & lngDomainIDToInventory.ToString & " AND Name=@Name;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@Name", If(strLocalDomainControllerName, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Case-insensitive lookup: the stored name is upper-cased by SQLite and the argument by
    ''' ToUpper, so 'user' and 'USER' give the same ID. A Nothing argument makes ToUpper throw,
    ''' which is logged and returns 0.
    ''' </summary>
    Public Function GetIDSchemaClass(strSchemaClass As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT IDSchemaClass "
            strSQL += "FROM SchemaClass "
            strSQL += "WHERE UPPER(SchemaClassName)=@SchemaClassName; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@SchemaClassName", strSchemaClass.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Reads the class description from ADClassDesc, not from SchemaClass, matching the class name
    ''' without regard to case. No match leaves the result empty.
    ''' </summary>
    Public Function GetSchemaClassDescription(strSchemaClass As String) As String
        Dim strResult As String = ""
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT ClassDescription "
            strSQL += "FROM ADClassDesc "
            strSQL += "WHERE UPPER(ClassName)=@ClassName; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ClassName", strSchemaClass.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                strResult = sRead.GetString(0)
            End While

            ' Each single quote is doubled, so "it's" comes back as "it''s". That is the escape
            ' for a quote inside a single-quoted SQL literal; if the text is later bound as a
            ' command parameter instead, both quotes are kept as written.
            strResult = strResult.Replace("'", "''")

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' Resolves a parent object's GUID to its row ID among the objects stored for the controller in
    ''' lngIDDomainController, so a parent stored only under another controller is not found and 0
    ''' is returned. The GUID comparison ignores case on both sides. The query is the same as
    ''' GetIDAdObject's, so both give the same ID for the same GUID.
    ''' </summary>
    Public Function GetIDADObjectParent(strGUIDADObjetParent As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT IDADObject "
            strSQL += "FROM ADObject "
            ' lngIDDomainController is written into the text by implicit conversion; it must
            ' already hold the controller whose objects are being stored.
            strSQL += "WHERE IDDomainController=" & lngIDDomainController & " AND UPPER(ObjectGUID) =@ObjectGUID; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ObjectGUID", strGUIDADObjetParent.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Same scoped lookup as GetIDADObjectParent: the object must belong to the controller in
    ''' lngIDDomainController. The square brackets are identifier quoting and do not change what
    ''' matches.
    ''' </summary>
    Public Function GetIDAdObject(strObjectGUID As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "Select [IDAdObject] "
            strSQL += "FROM ADObject "
            strSQL += "WHERE [IDDomainController]=" & lngIDDomainController.ToString & " "
            strSQL += "AND UPPER(ObjectGUID)=@ObjectGUID; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ObjectGUID", strObjectGUID.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Searches for the GUID under every controller of the inventory in lngIDInventory, not only
    ''' the current controller. When several controllers stored the same object, each copy has its
    ''' own row, and the ID returned is that of the last row read.
    ''' </summary>
    Public Function GetIDAdObjectInInventory(strObjectGUID As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT O.IDADObject "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            ' lngIDInventory selects the inventory; it must be set before this call, or the join
            ' finds nothing and 0 is returned.
            strSQL += "WHERE I.IDInventory = " & lngIDInventory.ToString & " "
            strSQL += "AND UPPER(O.ObjectGUID) = @ObjectGUID;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ObjectGUID", strObjectGUID.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Maps an attribute name to its ID in AttributeName, ignoring case. The query has no inventory
    ''' or object filter, so one name has one ID for the whole database, and 0 means the name is not
    ''' stored yet.
    ''' </summary>
    Public Function GetIDName(strParamAttributeName As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "Select [IDName] "
            strSQL += "FROM AttributeName "
            strSQL += "WHERE UPPER([Name])=@Name;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@Name", strParamAttributeName.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

    ''' <summary>
    ''' Returns the stored description for an attribute name matched without regard to case. A NULL
    ''' description and a missing row both give an empty string. Found text has its single quotes
    ''' doubled, as in GetSchemaClassDescription.
    ''' </summary>
    Public Function GetAttributeDescription(strParamName As String) As String
        Dim strResult As String = ""
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT AttributeDescription "
            strSQL += "FROM ADAttributeDesc "
            strSQL += "WHERE UPPER(AttributeName)=@AttributeName; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@AttributeName", strParamName.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                If sRead.IsDBNull(0) Then
                    strResult = ""
                Else
                    strResult = sRead.GetString(0)
                    strResult = strResult.Replace("'", "''")
                End If

            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' Returns the schema details of one attribute as a flat list of 13 strings in SELECT order:
    ''' name, cn, attributeSyntax, oMSyntax, PropertyType, attributeID, isSingleValued,
    ''' adminDisplayName, adminDescription, isReplicated, isCritical, rangeUpper, rangeLower. Rows
    ''' whose cn is NULL are excluded by the query. Each further matching row appends another 13
    ''' entries, so indexes 0 to 12 always belong to the first row read. No match returns an empty
    ''' list.
    ''' </summary>
    Public Function GetAttributeDescriptionFields(strParamName As String) As List(Of String)
        Dim lstResult As New List(Of String)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT "
            strSQL += "AttributeName ,cn,attributeSyntax,oMSyntax,PropertyType,"
            strSQL += "attributeID,isSingleValued,adminDisplayName,adminDescription,"
            strSQL += "isReplicated,isCritical,rangeUpper,rangeLower "
            strSQL += "FROM ADAttributeDesc "
            ' The cn IS NOT NULL test keeps only rows that carry schema details, so an attribute
            ' that has only a description here yields an empty list.
            strSQL += "WHERE UPPER(AttributeName)=@AttributeName and cn IS NOT NULL;"
            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@AttributeName", strParamName.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                lstResult.Add(sRead.GetString(0))
                ' Each NULL text column becomes an empty string, so the positions of later fields
                ' never shift.
                If sRead.IsDBNull(1) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(1))
                End If
                If sRead.IsDBNull(2) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(2))
                End If
                If sRead.IsDBNull(3) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(3))
                End If
                If sRead.IsDBNull(4) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(4))
                End If

                If sRead.IsDBNull(5) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(5))
                End If

                ' A NULL isSingleValued is reported as "1"; a stored integer is added through
                ' implicit conversion to text, so 0 becomes "0".
                If sRead.IsDBNull(6) Then
                    lstResult.Add("1")
                Else
                    lstResult.Add(sRead.GetInt32(6))
                End If
                If sRead.IsDBNull(7) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(7))
                End If
                If sRead.IsDBNull(8) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(8))
                End If
                ' isReplicated also defaults to "1" when NULL, while isCritical below defaults to
                ' "0"; callers see these defaults as if they were stored.
                If sRead.IsDBNull(9) Then
                    lstResult.Add("1")
                Else
                    lstResult.Add(sRead.GetInt32(9))
                End If
                If sRead.IsDBNull(10) Then
                    lstResult.Add("0")
                Else
                    lstResult.Add(sRead.GetInt32(10))
                End If
                If sRead.IsDBNull(11) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(11))
                End If
                If sRead.IsDBNull(12) Then
                    lstResult.Add("")
                Else
                    lstResult.Add(sRead.GetString(12))
                End If

            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Unlike the name lookups, the value match is exact and case-sensitive, so "Abc" and "ABC" are
    ''' separate AttributeValue rows. Values are shared entries found by text alone, with no
    ''' inventory or object filter; 0 means the text is not stored yet.
    ''' </summary>
    Public Function GetIDValue(strParamPropertyValue As String) As Long
        Dim intResult As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "Select [IDValue] "
            strSQL += "FROM AttributeValue "
            strSQL += "WHERE [Value]=@Value;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@Value", If(strParamPropertyValue, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read
                ' Process Query Result
                intResult = sRead.GetInt32(0)
            End While

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return intResult
    End Function

#End Region

    ''' <summary>
    ''' Lists one object's attributes within a given inventory and merges identical values reported
    ''' by several domain controllers. Each row is a list of four strings: attribute name, value,
    ''' the controller names joined with ' || ', and the attribute description. Example:
    ''' 'description' holding "A" on DC1 and DC2 and "B" on DC3 gives two rows,
    ''' ("description","A","DC1 || DC2") and ("description","B","DC3"), which shows where
    ''' controllers disagree.
    ''' </summary>
    Public Function GetAdObjectProperties(strParamObjectGUID As String, lngParamIDInventory As Long) As List(Of List(Of String))
        Dim lstResult As New List(Of List(Of String))
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT AN.Name, AV.Value, GROUP_CONCAT(DC.Name, ' || ') AS DomainControllers, AN.Description "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            strSQL += "INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            ' The inventory comes from the argument rather than lngIDInventory, so any stored
            ' inventory can be shown without changing the shared value.
            strSQL += "WHERE I.IDInventory = " & lngParamIDInventory.ToString & " "
            strSQL += "AND UPPER(O.ObjectGUID) = @ObjectGUID "
            ' Grouping by the upper-cased name and the exact value merges only identical values;
            ' names that differ only in case fall into one group. The order of names inside the
            ' joined controller list is not fixed by the query.
            strSQL += "GROUP BY UPPER(AN.Name), AV.Value "
            strSQL += "ORDER BY UPPER(AN.Name), DC.Name;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ObjectGUID", strParamObjectGUID.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim tmpLst As New List(Of String)
                tmpLst.Add(sRead.GetString(0))      'Property Name
                tmpLst.Add(sRead.GetString(1))      'Property Value
                tmpLst.Add(sRead.GetString(2))      'Domain Controllers Name
                tmpLst.Add(sRead.GetString(3))      'AttributeName.Description
                lstResult.Add(tmpLst)
                tmpLst = Nothing

            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Same joins and filter without GROUP BY, so each controller's copy of an attribute is its own
    ''' row of three strings: name, value and description. The controller name orders the rows but
    ''' is not returned. An attribute stored by three controllers therefore appears three times in a
    ''' row, even when the values are equal.
    ''' </summary>
    Public Function GetAdObjectPropertiesNOTGROUPED(strParamObjectGUID As String, lngParamIDInventory As Long) As List(Of List(Of String))
        Dim lstResult As New List(Of List(Of String))
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT AN.Name, AV.Value, AN.Description "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            strSQL += "INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            strSQL += "WHERE I.IDInventory = " & lngParamIDInventory.ToString & " "
            strSQL += "AND UPPER(O.ObjectGUID) = @ObjectGUID "
            strSQL += "ORDER BY UPPER(AN.Name), DC.Name;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@ObjectGUID", strParamObjectGUID.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim tmpLst As New List(Of String)
                tmpLst.Add(sRead.GetString(0))      'Property Name
                tmpLst.Add(sRead.GetString(1))      'Property Value
                tmpLst.Add(sRead.GetString(2))      'AttributeName.Description
                lstResult.Add(tmpLst)
                tmpLst = Nothing

            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

#Region "GET UserInfo"

    ''' <summary>
    ''' Builds one row per user object of the inventory in lngIDInventory and appends it to the
    ''' shared lstDomainUsersProperties instead of returning it. The list is not cleared first, so a
    ''' second call adds the same users again. Each row holds eleven strings in the commented order
    ''' below, none of them NULL, because every CASE maps a missing value to '' or '0'.
    ''' </summary>
    Public Sub GetUserProperties()
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' CAST to TEXT lets the ID be read with GetString like every other column of the row.
            strSQL = "SELECT CAST (O.IDAdObject AS TEXT) AS IDAdObject, "
            ' Each joined row carries one attribute. CASE AN.Name WHEN 'name' yields its value
            ' only on the matching row and NULL elsewhere, and MAX over the user's group keeps the
            ' non-NULL value. The outer CASE turns an absent attribute into ''. The same pattern
            ' repeats for every column.
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'name' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'name' THEN AV.Value END) END AS Name, "
            ' A lastLogon equal to 0 is blanked inside the CASE; of the remaining values reported
            ' by the controllers, MAX keeps the greatest as stored.
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'lastLogon' THEN CASE AV.Value WHEN 0 THEN '' ELSE AV.Value END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'lastLogon' THEN CASE AV.Value WHEN 0 THEN '' ELSE AV.Value END END) END AS LastLogon, "
            ' passwordExpirationDate uses MIN, so the smallest stored value across controllers
            ' wins, and a result of '0' is shown as ''.
            strSQL += "CASE WHEN MIN(CASE AN.Name WHEN 'passwordExpirationDate' THEN AV.Value END) IS NULL THEN '' ELSE CASE WHEN MIN(CASE AN.Name WHEN 'passwordExpirationDate' THEN AV.Value END) IS '0' THEN '' ELSE MIN(CASE AN.Name WHEN 'passwordExpirationDate' THEN AV.Value END) END END AS PWDExpirationDate, "
            ' logonCount is summed over the controllers' rows, so a user with counts 5 and 7 on
            ' two controllers shows 12. With no count at all, the column gives '0'.
            strSQL += "CASE WHEN CAST (SUM(CASE AN.Name WHEN 'logonCount' THEN AV.Value END) AS TEXT) IS NULL THEN '0' ELSE CAST (SUM(CASE AN.Name WHEN 'logonCount' THEN AV.Value END) AS TEXT) END AS LogonCount, "
            ' Each UAC flag becomes 'X' for 1 and '' for 0; any other value becomes NULL inside
            ' the CASE and ends up '' as well. When controllers disagree, MAX picks 'X' over '',
            ' so one controller reporting the flag is enough to mark it.
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_02_ACCOUNTDISABLE' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_02_ACCOUNTDISABLE' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS DISABLED, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_05_LOCKOUT' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_05_LOCKOUT' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS LOCKOUT, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_06_PASSWD_NOTREQD' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_06_PASSWD_NOTREQD' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS PWDNOTREQ, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_07_PASSWD_CANT_CHANGE' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_07_PASSWD_CANT_CHANGE' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS PWDCANTCHANGE, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_17_DONT_EXPIRE_PASSWORD' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_17_DONT_EXPIRE_PASSWORD' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS PWDDONTEXPIRE, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'UAC_24_PASSWORD_EXPIRED' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'UAC_24_PASSWORD_EXPIRED' THEN CASE AV.Value WHEN 0 THEN '' WHEN 1 THEN 'X' END END) END AS PWDEXPIRED "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F            ON (I.IDInventory = F.IDInventory) "
            strSQL += "INNER JOIN Domain D            ON (F.IDForest = D.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "INNER JOIN ADObject O          ON (DC.IDDomainController = O.IDDomainController) "
            ' These are LEFT JOINs, but the WHERE tests on SC.SchemaClassName and AN.Name reject
            ' NULL, so only user objects with at least one of the listed attributes appear.
            strSQL += "LEFT JOIN SchemaClass SC       ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "LEFT JOIN ADObjectAttribute A  ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "LEFT JOIN AttributeName AN     ON (A.IDName = AN.IDName) "
            strSQL += "LEFT JOIN AttributeValue AV    ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "AND UPPER(SC.SchemaClassName) = UPPER('user') "
            strSQL += "AND (AN.Name = 'name' OR AN.Name = 'lastLogon' OR AN.Name = 'passwordExpirationDate' "
            strSQL += "  OR AN.Name = 'logonCount' OR AN.Name = 'UAC_02_ACCOUNTDISABLE' "
            strSQL += "  OR AN.Name = 'UAC_05_LOCKOUT' OR AN.Name = 'UAC_06_PASSWD_NOTREQD' "
            strSQL += "  OR AN.Name = 'UAC_07_PASSWD_CANT_CHANGE' OR AN.Name = 'UAC_17_DONT_EXPIRE_PASSWORD' "
            strSQL += "  OR AN.Name = 'UAC_24_PASSWORD_EXPIRED') "
            ' Grouping by upper-cased GUID and name merges the copies of one user stored under
            ' different domain controllers into a single row, sorted by name ignoring case.
            strSQL += "GROUP BY UPPER(O.ObjectGUID), UPPER(O.Name) "
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim lst As New List(Of String)
                lst.Add(sRead.GetString(0))     ' IDAdObject
                lst.Add(sRead.GetString(1))     ' User
                lst.Add(sRead.GetString(2))     ' LastLogon
                lst.Add(sRead.GetString(3))     ' PasswordExpirations
                lst.Add(sRead.GetString(4))     ' Logon Count
                lst.Add(sRead.GetString(5))     ' Disabled?
                lst.Add(sRead.GetString(6))     ' Locked?
                lst.Add(sRead.GetString(7))     ' Can the user not have a password?
                lst.Add(sRead.GetString(8))     ' User cannot change password
                lst.Add(sRead.GetString(9))     ' Password ever expires
                lst.Add(sRead.GetString(10))     ' Password has expired
                lstDomainUsersProperties.Add(lst)
                lst = Nothing

            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

    End Sub

#End Region

#Region "GET group information"

    ''' <summary>
    ''' Builds one ClassGroupAttributes per group object in lngIDInventory, fills its attributes,
    ''' SID and RID, and ages in days, and assigns a risk level from 1 to 5. With boolGetMemberInfo
    ''' True it also resolves members, users whose primary group this is, and parent groups through
    ''' lstADObjectInfo. That list must then be supplied; with Nothing, the first FindIndex throws,
    ''' the error is logged and only the groups read so far are returned. With boolGetMemberInfo
    ''' False, nothing is added to the member lists here, and the risk rules below see them as they
    ''' were constructed.
    ''' </summary>
    Public Function GetGroupProperties(boolGetMemberInfo As Boolean, Optional lstADObjectInfo As List(Of ClassADObjectInfo) = Nothing) As List(Of ClassGroupAttributes)
        Dim lstGroupsAttributes As New List(Of ClassGroupAttributes)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Each group's attribute rows fold into one row: IIF yields the value from
            ' AttributeValue for the matching attribute name and '' otherwise, and MAX keeps the
            ' non-empty text, since '' sorts below any other text. A missing attribute therefore
            ' comes back as '', never NULL, which the GetString calls below rely on.
            strSQL = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('cn'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('objectSid'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS objectSid "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('groupType'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS groupType "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('info'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS info "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('description'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS description "
            ' member and memberOf are read as single values and split on ';' further down, so
            ' several members are carried in one stored value.
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('member'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS member "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('memberOf'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS memberOf "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenCreated'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenCreated "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenChanged'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenChanged "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('Path'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS Path "
            strSQL += "FROM Inventory I "
            strSQL += "    INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "    INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "    INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "    INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            ' Inner joins throughout, so a group appears only if it has at least one of the listed
            ' attributes.
            strSQL += "    INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "    INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "    INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "    INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "    AND UPPER(SC.SchemaClassName) = UPPER('group') "
            strSQL += "    AND (UPPER(AN.Name) IN (UPPER('name'), UPPER('groupType'), UPPER('info'), UPPER('description'), UPPER('member'), UPPER('memberOf'), UPPER('whenCreated'), UPPER('whenChanged'), UPPER('Path'), UPPER('distinguishedName'), UPPER('cn'), UPPER('objectSid'))) "
            ' GROUP BY ObjectGUID collapses the copies stored by every controller into one row;
            ' IDAdObject then comes from one of the grouped rows.
            strSQL += "GROUP BY O.ObjectGUID "
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttributes As New ClassGroupAttributes

                clsNewAttributes.IDAdObject = sRead.GetInt32(0)
                clsNewAttributes.ObjectGUID = sRead.GetString(1)
                clsNewAttributes.Name = sRead.GetString(2)
                clsNewAttributes.Cn = sRead.GetString(3)
                clsNewAttributes.ObjectSID = sRead.GetString(4)
                ' groupType must hold integer text. An empty value makes Convert.ToInt64 throw,
                ' which is logged and ends the read with the groups gathered so far.
                clsNewAttributes.GroupType = Convert.ToInt64(sRead.GetString(5))
                clsNewAttributes.GroupTypeDescription = GetGroupTypeDescription(clsNewAttributes.GroupType)
                clsNewAttributes.DistinguishedName = sRead.GetString(6)
                clsNewAttributes.Info = sRead.GetString(7)
                clsNewAttributes.Description = sRead.GetString(8)
                clsNewAttributes.Member = sRead.GetString(9)
                clsNewAttributes.MemberOf = sRead.GetString(10)
                clsNewAttributes.WhenCreated = sRead.GetString(11)
                clsNewAttributes.WhenChanged = sRead.GetString(12)
                clsNewAttributes.Path = sRead.GetString(13)
                ' Flags and counters start at false and zero and RiskLevel starts at 1, the lowest
                ' level, before the member scan and the risk rules below raise them.
                clsNewAttributes.IsPrivilegedGroup = False
                clsNewAttributes.IsPrimaryGroup = False
                clsNewAttributes.ContainsUsers = False
                clsNewAttributes.NumberOfUsers = 0
                clsNewAttributes.NumberOfUsersAsPrimaryGroup = 0
                clsNewAttributes.ContainsForeignSecurityPrincipals = False
                clsNewAttributes.NumberOfForeignSecurityPrincipals = 0
                clsNewAttributes.ContainsComputers = False
                clsNewAttributes.NumberOfComputers = 0
                clsNewAttributes.ContainsOtherTypeOfObjects = False
                clsNewAttributes.NumberOfOtherTypeOfObjects = 0
                clsNewAttributes.RiskLevel = 1
                ' The SID and RID derived from objectSid are the key for the privileged check,
                ' which counts WellKnownSIDs rows that match both parts and have Privileged set.
                clsNewAttributes.SID = GetSIDFromObjectSID(clsNewAttributes.ObjectSID)
                clsNewAttributes.RID = GetRIDFromObjectSID(clsNewAttributes.ObjectSID)
                clsNewAttributes.IsPrivilegedGroup = GetPrivilegedGroupConfirmation(clsNewAttributes.SID, clsNewAttributes.RID)

                ' Calculate the last time that the object was changed
                Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttributes.WhenChanged)
                ' Now minus the parsed date gives the age in fractional days. Convert.ToDateTime
                ' parses with the current culture, and there is no IsDate fallback here, so
                ' whenChanged and whenCreated must hold parsable dates.
                clsNewAttributes.NumberOfDaysAfterBeingChanged = ts.TotalDays

                ' Calculate the last time that the object was created
                ts = Now - Convert.ToDateTime(clsNewAttributes.WhenCreated)
                clsNewAttributes.NumberOfDaysAfterBeingCreated = ts.TotalDays

                ' Member resolution mutates lstADObjectInfo: each resolved entry's
                ' NumberOfGroupsThatIsMemberOf grows and its RiskLevel may rise. The counts
                ' therefore accumulate across every group in this loop, and reusing the same list
                ' for a second call adds to them again.
                If boolGetMemberInfo Then
                    Dim tmpIndex As Integer

                    'Get and populate the information from the Members
                    If clsNewAttributes.Member.Split(";").Length > 0 Then
                        For Each strMember As String In clsNewAttributes.Member.Split(";")
                            If strMember.Trim.Length > 0 Then
                                ' Members are matched by exact, case-sensitive distinguished name,
                                ' and FindIndex takes the first entry with that name. A member
                                ' with no entry in lstADObjectInfo is left out of the member list
                                ' and the counts.
                                tmpIndex = lstADObjectInfo.FindIndex(Function(F) F.DistinguishedName = strMember)
                                If tmpIndex >= 0 Then
                                    Dim clsGroupMember As New ClassGroupMember
                                    With lstADObjectInfo(tmpIndex)
                                        clsGroupMember.IDAdObject = .IDAdObject
                                        clsGroupMember.ObjectGUID = .ObjectGUID
                                        clsGroupMember.ObjectSID = .ObjectSID
                                        clsGroupMember.DistinguishedName = strMember
                                        clsGroupMember.Name = .Name
                                        clsGroupMember.SamAccountName = .SamAccountName
                                        ' StrConv to proper case turns 'foreignSecurityPrincipal'
                                        ' into 'Foreignsecurityprincipal'; the type test below
                                        ' upper-cases it again, so the stored spelling of the
                                        ' class name does not matter.
                                        clsGroupMember.GroupMemberType = StrConv(.SchemaClassName, vbProperCase)
                                        ' The disable flag is text: "0" means Enabled, "1" means
                                        ' Disabled, and anything else, including '' for an absent
                                        ' flag, shows as "-".
                                        Select Case lstADObjectInfo(tmpIndex).UAC_02_ACCOUNTDISABLE
                                            Case "0"
                                                clsGroupMember.GroupMemberStatus = "Enabled"
                                            Case "1"
                                                clsGroupMember.GroupMemberStatus = "Disabled"
                                            Case Else
                                                clsGroupMember.GroupMemberStatus = "-"
                                        End Select

                                        ' Each member adds to exactly one of the user, foreign
                                        ' security principal, computer or other counters and sets
                                        ' the matching Contains flag.
                                        Select Case clsGroupMember.GroupMemberType.ToUpper
                                            Case "USER"
                                                clsNewAttributes.ContainsUsers = True
                                                clsNewAttributes.NumberOfUsers += 1
                                            Case "FOREIGNSECURITYPRINCIPAL"
                                                clsNewAttributes.ContainsForeignSecurityPrincipals = True
                                                clsNewAttributes.NumberOfForeignSecurityPrincipals += 1
                                                ' For a foreign security principal, the SID parts of
                                                ' its own objectSid are looked up in WellKnownSIDs,
                                                ' and a found name is appended in parentheses, so a
                                                ' member named "X" becomes "X (Y)" when the pair is
                                                ' listed as Y.
                                                Dim strExternalName As String = GetWellKnownSIDsSIDName(GetSIDFromObjectSID(.ObjectSID), GetRIDFromObjectSID(.ObjectSID))
                                                If strExternalName.Length > 0 Then
                                                    clsGroupMember.Name &= " (" & strExternalName & ")"
                                                End If
                                            Case "COMPUTER"
                                                clsNewAttributes.ContainsComputers = True
                                                clsNewAttributes.NumberOfComputers += 1
                                            Case Else
                                                clsNewAttributes.ContainsOtherTypeOfObjects = True
                                                clsNewAttributes.NumberOfOtherTypeOfObjects += 1
                                        End Select
                                        ' This updates the shared entry in lstADObjectInfo rather
                                        ' than the new member record, so the object's group count
                                        ' covers every group that lists it.
                                        .NumberOfGroupsThatIsMemberOf += 1
                                        'Check if the inspected object is a user
                                        If .SchemaClassName.ToUpper = "USER" And clsNewAttributes.IsPrivilegedGroup Then
                                            'Check if the Risk Level is not lower than 4
                                            If .RiskLevel < 4 Then .RiskLevel = 4
                                        End If

                                    End With

                                    clsNewAttributes.lstClassGroupMember.Add(clsGroupMember)
                                End If

                            End If
                        Next
                    End If

                    'Get and populate the information from the users that have this group as the Primary Group
                    tmpIndex = lstADObjectInfo.FindIndex(Function(F) F.PrimaryGroupID = clsNewAttributes.RID)
                    ' FindIndex only tests whether any object has this RID as its PrimaryGroupID;
                    ' the loop below then visits every such object in the list.
                    If tmpIndex >= 0 Then
                        clsNewAttributes.IsPrimaryGroup = True
                        ' Entries are compared by PrimaryGroupID against this group's RID, so the
                        ' same RID in another domain of the inventory also matches.
                        For Each clsADObjectInfo As ClassADObjectInfo In lstADObjectInfo
                            If clsADObjectInfo.PrimaryGroupID = clsNewAttributes.RID Then
                                Dim clsGroupMember As New ClassGroupMember
                                With clsADObjectInfo
                                    clsGroupMember.IDAdObject = .IDAdObject
                                    clsGroupMember.ObjectGUID = .ObjectGUID
                                    clsGroupMember.DistinguishedName = .DistinguishedName
                                    clsGroupMember.Name = .Name
                                    clsGroupMember.SamAccountName = .SamAccountName
                                    clsGroupMember.GroupMemberType = StrConv(.SchemaClassName, vbProperCase)
                                    Select Case .UAC_02_ACCOUNTDISABLE
                                        Case "0"
                                            clsGroupMember.GroupMemberStatus = "Enabled"
                                        Case "1"
                                            clsGroupMember.GroupMemberStatus = "Disabled"
                                        Case Else
                                            clsGroupMember.GroupMemberStatus = "-"
                                    End Select

                                    Select Case clsGroupMember.GroupMemberType.ToUpper
                                        Case "USER"
                                            clsNewAttributes.ContainsUsers = True
                                            clsNewAttributes.NumberOfUsers += 1
                                            ' Users added here count both as users and as
                                            ' primary-group users, so NumberOfUsersAsPrimaryGroup
                                            ' never exceeds NumberOfUsers.
                                            clsNewAttributes.NumberOfUsersAsPrimaryGroup += 1
                                        Case "FOREIGNSECURITYPRINCIPAL"
                                            clsNewAttributes.ContainsForeignSecurityPrincipals = True
                                            clsNewAttributes.NumberOfForeignSecurityPrincipals += 1
                                            Dim strExternalName As String = GetWellKnownSIDsSIDName(GetSIDFromObjectSID(.ObjectSID), GetRIDFromObjectSID(.ObjectSID))
                                            If strExternalName.Length > 0 Then
                                                clsGroupMember.Name &= " (" & strExternalName & ")"
                                            End If
                                        Case "COMPUTER"
                                            clsNewAttributes.ContainsComputers = True
                                            clsNewAttributes.NumberOfComputers += 1
                                        Case Else
                                            clsNewAttributes.ContainsOtherTypeOfObjects = True
                                            clsNewAttributes.NumberOfOtherTypeOfObjects += 1
                                    End Select
                                    ' As with listed members, the shared entry's group count and,
                                    ' for users of a privileged group, its RiskLevel are raised
                                    ' here.
                                    .NumberOfGroupsThatIsMemberOf += 1
                                    'Check if the inspected object is a user
                                    If .SchemaClassName.ToUpper = "USER" And clsNewAttributes.IsPrivilegedGroup Then
                                        'Check if the Risk Level is not lower than 4
                                        If .RiskLevel < 4 Then .RiskLevel = 4
                                    End If
                                End With
                                clsNewAttributes.lstClassGroupMember.Add(clsGroupMember)
                            End If
                        Next
                    End If

                    'Get and populate the information from the groups that this group is member of
                    Dim lstMemberOF As String() = clsNewAttributes.MemberOf.Split(";")
                    If lstMemberOF.Length > 0 Then
                        For Each strMemberOF As String In lstMemberOF
                            If strMemberOF.Trim.Length > 0 Then
                                tmpIndex = lstADObjectInfo.FindIndex(Function(F) F.DistinguishedName = strMemberOF)
                                If tmpIndex >= 0 Then
                                    Dim clsGroupMemberOf As New ClassGroupMemberOf

                                    clsGroupMemberOf.IDAdObject = lstADObjectInfo(tmpIndex).IDAdObject
                                    clsGroupMemberOf.ObjectGUID = lstADObjectInfo(tmpIndex).ObjectGUID
                                    clsGroupMemberOf.ObjectSID = lstADObjectInfo(tmpIndex).ObjectSID
                                    clsGroupMemberOf.DistinguishedName = strMemberOF
                                    clsGroupMemberOf.Name = lstADObjectInfo(tmpIndex).Name

                                    clsNewAttributes.lstClassGroupMemberOf.Add(clsGroupMemberOf)
                                End If
                            End If
                        Next
                    End If
                End If

                'Set the Risk Level of the object
                If clsNewAttributes.IsPrivilegedGroup And clsNewAttributes.RiskLevel < 4 Then clsNewAttributes.RiskLevel = 4
                ' The risk rules run in this order: a privileged group gets 4; a member of a
                ' privileged group gets 4; no members and no parents gives 3; any foreign security
                ' principal gives 5, overriding all; no members but some parents gives 2. Example:
                ' a non-privileged, memberless group that belongs to an ordinary group fails the
                ' first four tests and ends at 2.
                If clsNewAttributes.RiskLevel < 4 Then
                    ' Each parent's SID parts are checked against the privileged list; one hit is
                    ' enough, so the loop stops there.
                    For Each clsGroupMemberOf As ClassGroupMemberOf In clsNewAttributes.lstClassGroupMemberOf
                        If GetPrivilegedGroupConfirmation(GetSIDFromObjectSID(clsGroupMemberOf.ObjectSID), GetRIDFromObjectSID(clsGroupMemberOf.ObjectSID)) Then
                            clsNewAttributes.RiskLevel = 4
                            Exit For
                        End If
                    Next
                End If

                ' Example: a non-privileged group with no members and no parents moves from 1 to
                ' 3, while a privileged one keeps its 4 because the test needs a level below 3.
                If clsNewAttributes.RiskLevel < 3 And clsNewAttributes.lstClassGroupMember.Count = 0 And clsNewAttributes.lstClassGroupMemberOf.Count = 0 Then clsNewAttributes.RiskLevel = 3

                ' This is set without a comparison, so 5 replaces even a 4 from the privileged
                ' rules.
                If clsNewAttributes.ContainsForeignSecurityPrincipals Then clsNewAttributes.RiskLevel = 5

                ' This rule can only fire for groups still at 1, because every earlier rule sets 3
                ' or more.
                If clsNewAttributes.RiskLevel < 2 And clsNewAttributes.lstClassGroupMember.Count = 0 And clsNewAttributes.lstClassGroupMemberOf.Count > 0 Then clsNewAttributes.RiskLevel = 2

                lstGroupsAttributes.Add(clsNewAttributes)

            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstGroupsAttributes
    End Function

#End Region

#Region "GET Computer Attributes"

    ''' <summary>
    ''' Builds one ClassComputerAttributes per computer object in lngIDInventory. It derives days
    ''' since last logon, change and creation, splits each SPN into parts, names the primary group
    ''' and attaches the OS end-of-support risk. The three lookup lists are loaded once before the
    ''' main query and searched in memory for each computer.
    ''' </summary>
    Public Function GetComputerAttributes() As List(Of ClassComputerAttributes)
        Dim lstComputerAttributes As New List(Of ClassComputerAttributes)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Dim lstPrimaryGroupInfo As New List(Of ClassPrimaryGroupInformation)
        Dim lstSPNApplications As New List(Of ClassSPNApplication)
        Dim lstOSVersions As New List(Of ClassOSVersion)

        Try

            ' Get a list with the primary groups information
            lstPrimaryGroupInfo = GetPrimaryGroupInformation()
            ' GetOSVersion returns every OSVersions row with its risk already computed, plus a
            ' trailing Unknown entry whose build is 999999999.
            lstSPNApplications = GetSPNApplication()
            lstOSVersions = GetOSVersion()

            ' Same MAX(IIF) fold as in GetGroupProperties, here over twenty attributes, read from
            ' index 2 to 21; absent ones come back as ''.
            strSQL = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('objectSid'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS objectSid "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('cn'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('DNSHostName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DNSHostName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LastLogon'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LastLogon "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LastLogonTimeStamp'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LastLogonTimeStamp "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('OperatingSystem'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OperatingSystem "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('OperatingSystemServicePack'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OperatingSystemServicePack "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('OperatingSystemVersion'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OperatingSystemVersion "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PrimaryGroupID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PrimaryGroupID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ServicePrincipalName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ServicePrincipalName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_02_AccountDisable'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_02_AccountDisable "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_06_PassWD_NotReqd'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_06_PassWD_NotReqd "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_13_WorkStation_Trust_Account'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_13_WorkStation_Trust_Account "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_17_Dont_Expire_Password'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_17_Dont_Expire_Password "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_20_Trusted_For_Delegation'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_20_Trusted_For_Delegation "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenCreated'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenCreated "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenChanged'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenChanged "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('Path'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS Path "
            strSQL += "FROM Inventory I "
            strSQL += "    INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "    INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "    INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "    INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "    INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "    INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "    INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "    INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "AND UPPER(SC.SchemaClassName) = UPPER('computer') AND "
            strSQL += "(UPPER(AN.Name) IN (UPPER('objectSid'), UPPER('name'), UPPER('cn'), UPPER('distinguishedName'), UPPER('DNSHostName'), UPPER('LastLogon'), UPPER('LastLogonTimeStamp'), "
            strSQL += "                    UPPER('OperatingSystem'), UPPER('OperatingSystemServicePack'), UPPER('OperatingSystemVersion'), UPPER('PrimaryGroupID'), UPPER('ServicePrincipalName'), "
            strSQL += "					 UPPER('UAC_02_AccountDisable'), UPPER('UAC_06_PassWD_NotReqd'), UPPER('UAC_13_WorkStation_Trust_Account'), UPPER('UAC_17_Dont_Expire_Password'), "
            strSQL += "                    UPPER('UAC_20_Trusted_For_Delegation'), UPPER('whenCreated'), UPPER('whenChanged'), UPPER('Path'))) "
            strSQL += "GROUP BY O.ObjectGUID "
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassComputerAttributes
                With clsNewAttirbutes
                    ' IDAdObject is read as a 32-bit integer, and every other column as text,
                    ' including the UAC flags and PrimaryGroupID.
                    .IDAdObject = sRead.GetInt32(0)
                    .ObjectGUID = sRead.GetString(1)
                    .ObjectSID = sRead.GetString(2)
                    .Name = sRead.GetString(3)
                    .Cn = sRead.GetString(4)
                    .DistinguishedName = sRead.GetString(5)
                    .DNSHostName = sRead.GetString(6)
                    .LastLogon = sRead.GetString(7)
                    .LastLogonTimeStamp = sRead.GetString(8)
                    .OperatingSystem = sRead.GetString(9)
                    .OperatingSystemServicePack = sRead.GetString(10)
                    .OperatingSystemVersion = sRead.GetString(11)
                    .PrimaryGroupID = sRead.GetString(12)
                    .ServicePrincipalName = sRead.GetString(13)
                    .UAC_02_AccountDisable = sRead.GetString(14)
                    .UAC_06_PassWD_NotReqd = sRead.GetString(15)
                    .UAC_13_WorkStation_Trust_Account = sRead.GetString(16)
                    .UAC_17_Dont_Expire_Password = sRead.GetString(17)
                    .UAC_20_Trusted_For_Delegation = sRead.GetString(18)
                    .WhenCreated = sRead.GetString(19)
                    .WhenChanged = sRead.GetString(20)
                    .Path = sRead.GetString(21)
                    .SID = GetSIDFromObjectSID(.ObjectSID)
                    .RID = GetRIDFromObjectSID(.ObjectSID)

                    ' The later of the two logon values is used when both parse as dates. Example:
                    ' LastLogon 10 days ago and LastLogonTimeStamp 3 days ago compares as earlier,
                    ' so the else branch gives 3. Equal dates also take LastLogonTimeStamp.
                    If IsDate(.LastLogon) And IsDate(.LastLogonTimeStamp) Then
                        If Date.Compare(Convert.ToDateTime(.LastLogon), Convert.ToDateTime(.LastLogonTimeStamp)) > 0 Then
                            'Calculate the ElapsedDays after the last time the computer had logged in
                            Dim ts As TimeSpan = Now - Convert.ToDateTime(.LastLogon)
                            .NumberOfDaysAfterLastLogOn = ts.TotalDays
                        Else
                            Dim ts As TimeSpan = Now - Convert.ToDateTime(.LastLogonTimeStamp)
                            .NumberOfDaysAfterLastLogOn = ts.TotalDays
                        End If
                    ElseIf IsDate(.LastLogon) Then
                        Dim ts As TimeSpan = Now - Convert.ToDateTime(.LastLogon)
                        .NumberOfDaysAfterLastLogOn = ts.TotalDays
                    ElseIf IsDate(.LastLogonTimeStamp) Then
                        Dim ts As TimeSpan = Now - Convert.ToDateTime(.LastLogonTimeStamp)
                        .NumberOfDaysAfterLastLogOn = ts.TotalDays
                    Else
                        ' -1 marks a computer with neither logon value parsable as a date, which
                        ' keeps it apart from real ages.
                        .NumberOfDaysAfterLastLogOn = -1
                    End If

                    ' Calculate the last time that the computer was changed
                    Dim ts1 As TimeSpan = Now - Convert.ToDateTime(.WhenChanged)
                    ' whenChanged and whenCreated are expected to parse as dates; unlike the logon
                    ' values, there is no IsDate fallback for them.
                    .NumberOfDaysAfterBeingChanged = ts1.TotalDays

                    ' Calculate the last time that the computer was created
                    ts1 = Now - Convert.ToDateTime(.WhenCreated)
                    .NumberOfDaysAfterBeingCreated = ts1.TotalDays

                    '' Populates the lstClassServicePrincipalName
                    If .ServicePrincipalName.Length > 0 Then
                        ' All SPNs are stored ';'-separated in one value; empty pieces, for
                        ' example after a trailing ';', are skipped below.
                        Dim lstSPNs() As String = .ServicePrincipalName.Split(";")
                        Dim lstClassServicePrincipalName As New List(Of ClassServicePrincipalName)
                        For Each strSPNFull In lstSPNs
                            If strSPNFull.Length > 0 Then
                                Dim strSPNFirstPart As String = ""
                                Dim strSPNSecondPart As String = ""
                                Dim strSPNClass As String = ""
                                Dim strSPNHost As String = ""
                                Dim strSPNPort As String = ""
                                Dim strSPNService As String = ""

                                ' Populates the Full SPN attribute
                                If strSPNFull.IndexOf(":") > 0 Then
                                    ' An SPN is split at its first ':' into the class/host part
                                    ' and the port/service part. Example: "MSSQLSvc/srv01:1433"
                                    ' gives class "MSSQLSvc", host "srv01" and port "1433", and
                                    ' "ldap/srv01:389/name" gives port "389" and service "name". A
                                    ' ':' at index 0 fails the > 0 test, so that SPN is handled as
                                    ' having no ':'.
                                    strSPNFirstPart = strSPNFull.Substring(0, strSPNFull.IndexOf(":"))
                                    strSPNSecondPart = strSPNFull.Substring(strSPNFull.IndexOf(":") + 1)

                                    If strSPNFirstPart.IndexOf("/") > 0 Then
                                        ' strSPNFull.IndexOf returns the same index as
                                        ' strSPNFirstPart.IndexOf here, since the first part is a
                                        ' prefix of the full SPN and already contains the '/'.
                                        strSPNClass = strSPNFirstPart.Substring(0, strSPNFull.IndexOf("/"))
                                        strSPNHost = strSPNFirstPart.Substring(strSPNFull.IndexOf("/") + 1)
                                    Else
                                        strSPNClass = strSPNFirstPart
                                    End If

                                    If strSPNSecondPart.IndexOf("/") > 0 Then
                                        strSPNPort = strSPNSecondPart.Substring(0, strSPNSecondPart.IndexOf("/"))
                                        strSPNService = strSPNSecondPart.Substring(strSPNSecondPart.IndexOf("/") + 1)
                                    ElseIf IsNumeric(strSPNSecondPart) Then
                                        strSPNPort = strSPNSecondPart
                                    Else
                                        strSPNService = strSPNSecondPart
                                    End If
                                Else
                                    '' Check if the SPN has no ':'
                                    strSPNFirstPart = strSPNFull
                                    ' Without ':' the SPN is just class/host, so "HOST/srv01"
                                    ' gives class "HOST" and host "srv01". Without '/' as well,
                                    ' the whole text becomes the class and host stays ''.
                                    If strSPNFirstPart.IndexOf("/") > 0 Then
                                        strSPNClass = strSPNFirstPart.Substring(0, strSPNFull.IndexOf("/"))
                                        strSPNHost = strSPNFirstPart.Substring(strSPNFull.IndexOf("/") + 1)
                                    Else
                                        strSPNClass = strSPNFirstPart
                                    End If
                                End If
                                Dim clsSPNAttributes As New ClassServicePrincipalName
                                With clsSPNAttributes
                                    .ServiceClass = strSPNClass
                                    .Host = strSPNHost
                                    .Port = strSPNPort
                                    .ServiceName = strSPNService
                                End With

                                Dim tmpIndex As Integer
                                '' Populates the 'SPNApplication' value in lstClassServicePrincipalName
                                tmpIndex = lstSPNApplications.FindIndex(Function(F) F.SPNName.ToUpper = strSPNClass.ToUpper)
                                ' The service class is matched against KnownSPNs names ignoring
                                ' case; the first match supplies the application, and an unmatched
                                ' class gets ''.
                                If tmpIndex >= 0 Then
                                    clsSPNAttributes.SPNApplication = lstSPNApplications(tmpIndex).Application
                                Else
                                    clsSPNAttributes.SPNApplication = ""
                                End If

                                'Add the SPN to the computer
                                .lstServicePrincipalName.Add(clsSPNAttributes)
                            End If
                        Next
                    End If

                    '' Populates the 'PrimaryGroupName' value
                    Dim tmpIndex1 As Integer = lstPrimaryGroupInfo.FindIndex(Function(F) F.RID = .PrimaryGroupID)
                    ' The PrimaryGroupID text is compared with each group's RID. The group's name
                    ' is used, or its cn when name is empty, and '' when no group of the inventory
                    ' has that RID.
                    If tmpIndex1 >= 0 Then
                        .PrimaryGroupName = lstPrimaryGroupInfo(tmpIndex1).Name
                        If .PrimaryGroupName.Length = 0 Then .PrimaryGroupName = lstPrimaryGroupInfo(tmpIndex1).Cn
                    Else
                        .PrimaryGroupName = ""
                    End If
                    '' Populate the OS type (server or client)
                    '' 'If OperatingSystem contains "Server" then "SERVER" else "CLIENT"
                    Dim strTMP1 As String = If(.OperatingSystem.ToUpper.Contains("SERVER"), "SERVER", "CLIENT")
                    '' Prepare the operating system version to query lstOSVersions
                    '' Obtain the OSType and OSBuildNumber
                    Dim strTMP2 As String = .OperatingSystemVersion
                    ' An empty OperatingSystemVersion skips the lookup and goes straight to the
                    ' unknown-OS values, the same as a build with no matching entry.
                    If strTMP2.Length > 0 Then
                        ' Keeps the text between the first '(' and the next ')', so "10.0 (12345)"
                        ' gives "12345". With no '(' the whole string is kept, and with no ')'
                        ' after it the rest is kept.
                        strTMP2 = strTMP2.Substring(strTMP2.IndexOf("(") + 1)
                        If strTMP2.Contains(")") Then strTMP2 = strTMP2.Substring(0, strTMP2.IndexOf(")"))

                        ' The key is the OS type, "SERVER" when OperatingSystem contains "server"
                        ' in any case and "CLIENT" otherwise, followed by the extracted build. For
                        ' example, a server name with version "1.0 (777)" gives "SERVER777", which
                        ' must equal an entry's upper-cased OSType followed by its OSBuildNumber.
                        ' The trailing Unknown entry's type is "UNKNOWN", so it never matches.
                        Dim tmpIndex2 As Integer = lstOSVersions.FindIndex(Function(F) F.OSType.ToUpper & F.OSBuildNumber = strTMP1 & strTMP2)

                        If tmpIndex2 >= 0 Then
                            ' OSBuildNumber is set only on a match; otherwise it gets 999999999,
                            ' the same build as the Unknown entry that GetOSVersion appends.
                            .OSBuildNumber = strTMP2
                            '' Populate the OSEndOfSupport
                            .OSEndOfSupport = lstOSVersions(tmpIndex2).OSEndOfSupport
                            '' Populate the RiskLevel
                            .RiskLevel = lstOSVersions(tmpIndex2).RiskLevel
                            '' Populate the RiskLevelDescription
                            .RiskLevelDescription = lstOSVersions(tmpIndex2).RiskLevelDescription

                            ' The days are recomputed from the matched entry's date and are
                            ' positive once that date has passed; an entry without a date gives 0.
                            ' RiskLevel and its description come unchanged from the entry.
                            If .OSEndOfSupport.Length > 0 Then
                                'Calculate the ElapsedDays after the last time the OS reached end of support
                                ts1 = Now - Convert.ToDateTime(.OSEndOfSupport)
                                '' Copy the number of days since the OS have reached end-of-support
                                .NumberOfDaysAfterOSEndOfSupport = ts1.TotalDays
                            Else
                                .NumberOfDaysAfterOSEndOfSupport = 0
                            End If
                        Else
                            ' An unmatched build gets level 3 and the unknown-lifecycle text, the
                            ' same values GetOSVersion gives its Unknown entry.
                            .OSBuildNumber = "999999999"
                            '' Populate the OSEndOfSupport
                            .OSEndOfSupport = ""
                            .NumberOfDaysAfterOSEndOfSupport = 0
                            '' Populate the RiskLevel
                            .RiskLevel = 3
                            '' Populate the RiskLevelDescription
                            .RiskLevelDescription = "Unknown Operating System Lifecycle Support"
                        End If
                    Else
                        .OSBuildNumber = "999999999"
                        '' Populate the OSEndOfSupport
                        .OSEndOfSupport = ""
                        .NumberOfDaysAfterOSEndOfSupport = 0
                        '' Populate the RiskLevel
                        .RiskLevel = 3
                        '' Populate the RiskLevelDescription
                        .RiskLevelDescription = "Unknown Operating System Lifecycle Support"
                    End If
                End With
                lstComputerAttributes.Add(clsNewAttirbutes)

            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstComputerAttributes
    End Function

    ''' <summary>
    ''' Loads every KnownSPNs row as a name and application pair, sorted by name ignoring case.
    ''' GetComputerAttributes searches this list by service class.
    ''' </summary>
    Public Function GetSPNApplication() As List(Of ClassSPNApplication)
        Dim lstSPNApplication As New List(Of ClassSPNApplication)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            strSQL = "SELECT SPNName, Application "
            strSQL += "FROM KnownSPNs "
            strSQL += "ORDER BY UPPER(SPNName);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassSPNApplication
                clsNewAttirbutes.SPNName = sRead.GetString(0)
                clsNewAttirbutes.Application = sRead.GetString(1)

                lstSPNApplication.Add(clsNewAttirbutes)
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstSPNApplication
    End Function

    ''' <summary>
    ''' Loads the OSVersions table and gives each entry a risk level from 1 to 5 based on how far
    ''' its end-of-support date lies from now, then appends one Unknown entry. An empty
    ''' end-of-support date, or an OSType other than SERVER or CLIENT in any case, gives level 3 and
    ''' 0 days.
    ''' </summary>
    Public Function GetOSVersion() As List(Of ClassOSVersion)
        Dim lstOSVersion As New List(Of ClassOSVersion)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            strSQL = "SELECT OSType, OSName, OSReleaseDate, OSVersion, OSVersionNumber, OSBuildNumber, OSEndOfSupport  "
            strSQL += "FROM OSVersions "
            strSQL += "ORDER BY UPPER(OSBuildNumber);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' The variable is reused for each row and then for the Unknown entry, but a New
            ' instance is created each time, so the list entries stay distinct.
            Dim clsNewAttirbutes As ClassOSVersion
            ' Check if got any rows
            While sRead.Read()
                clsNewAttirbutes = New ClassOSVersion
                With clsNewAttirbutes
                    .OSType = sRead.GetString(0)
                    .OSName = sRead.GetString(1)
                    .OSReleaseDate = sRead.GetString(2)
                    .OSVersion = sRead.GetString(3)
                    .OSVersionNumber = sRead.GetString(4)
                    .OSBuildNumber = sRead.GetString(5)
                    .OSEndOfSupport = sRead.GetString(6)

                    ' NumberOfDaysAfterOSEndOfSupport is negative while support lasts: a date 45
                    ' days ahead gives about -45, and a date 10 days past gives about 10.
                    If .OSEndOfSupport.Length > 0 Then
                        'Calculate the ElapsedDays after the last time the OS reached end of support
                        Dim ts1 As TimeSpan = Now - Convert.ToDateTime(.OSEndOfSupport)
                        '' Copy the number of days since the OS have reached end-of-support
                        .NumberOfDaysAfterOSEndOfSupport = ts1.TotalDays
                        '' Populates the '.RiskLevel' value
                        Select Case .OSType.ToUpper
                            ' Server tiers: past the date gives 5, within 30 days 5, within 90
                            ' days 4, within 180 days 3, within 360 days 2, and otherwise 1.
                            ' Example: -45 fails > -30 but passes > -90, giving 4.
                            Case "SERVER"
                                If .NumberOfDaysAfterOSEndOfSupport > 0 Then
                                    .RiskLevel = 5
                                    .RiskLevelDescription = "Server Operating System Has Reached The End of Support"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -30 Then
                                    .RiskLevel = 5
                                    .RiskLevelDescription = "Server Operating System Will Reach The End of Support in Less Than 30 days"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -90 Then
                                    .RiskLevel = 4
                                    .RiskLevelDescription = "Server Operating System Will Reach The End of Support in Less Than 90 days"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -180 Then
                                    .RiskLevel = 3
                                    .RiskLevelDescription = "Server Operating System Will Reach The End of Support in Less Than 180 days"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -360 Then
                                    .RiskLevel = 2
                                    .RiskLevelDescription = "Server Operating System Will Reach The End of Support in Less Than 360 days"
                                Else
                                    .RiskLevel = 1
                                    .RiskLevelDescription = "Server Operating System Has Support"
                                End If
                            ' Client tiers are one level lower than server tiers for dates still
                            ' ahead, and there is no 360-day tier: -45 gives 3, and anything at or
                            ' before -180 gives 1.
                            Case "CLIENT"
                                If .NumberOfDaysAfterOSEndOfSupport > 0 Then
                                    .RiskLevel = 5
                                    .RiskLevelDescription = "Client Operating System Has Reached The End of Support"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -30 Then
                                    .RiskLevel = 4
                                    .RiskLevelDescription = "Client Operating System Will Reach The End of Support in Less Than 30 days"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -90 Then
                                    .RiskLevel = 3
                                    .RiskLevelDescription = "Client Operating System Will Reach The End of Support in Less Than 90 days"
                                ElseIf .NumberOfDaysAfterOSEndOfSupport > -180 Then
                                    .RiskLevel = 2
                                    .RiskLevelDescription = "Client Operating System Will Reach The End of Support in Less Than 180 days"
                                Else
                                    .RiskLevel = 1
                                    .RiskLevelDescription = "Client Operating System Has Support"
                                End If
                            ' The day count computed above is reset to 0 for an unknown type, so
                            ' it never feeds the tiers.
                            Case Else
                                .NumberOfDaysAfterOSEndOfSupport = 0
                                .RiskLevel = 3
                                .RiskLevelDescription = "Unknown Operating System Lifecycle Support"
                        End Select
                    Else
                        .NumberOfDaysAfterOSEndOfSupport = 0
                        '' Populate the RiskLevel
                        .RiskLevel = 3
                        '' Populate the RiskLevelDescription
                        .RiskLevelDescription = "Unknown Operating System Lifecycle Support"
                    End If
                End With

                lstOSVersion.Add(clsNewAttirbutes)
            End While
            ' The Unknown entry is appended after the loop, even when the table is empty, with
            ' build 999999999 and level 3. If the query fails, it is not added.
            clsNewAttirbutes = New ClassOSVersion
            With clsNewAttirbutes
                .OSType = "Unknown"
                .OSName = "Unknown"
                .OSReleaseDate = ""
                .OSVersion = ""
                .OSVersionNumber = ""
                .OSBuildNumber = "999999999"
                .OSEndOfSupport = ""
                .NumberOfDaysAfterOSEndOfSupport = 0
                '' Populates the '.RiskLevel' value
                .RiskLevel = 3
                .RiskLevelDescription = "Unknown Operating System Lifecycle Support"
            End With
            lstOSVersion.Add(clsNewAttirbutes)

            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstOSVersion
    End Function

#End Region

#Region "GET AD Object Info (used internaly on the code)"

    ''' <summary>
    ''' Produces the lookup list that GetGroupProperties uses to resolve members: one entry per
    ''' object GUID in lngIDInventory, of any class, with SID, name, DN, sAMAccountName, primary
    ''' group ID and disable flag as text. Objects with none of the six listed attributes are not
    ''' returned, because of the inner joins.
    ''' </summary>
    Public Function GetADObjectInfo() As List(Of ClassADObjectInfo)
        Dim lstResult As New List(Of ClassADObjectInfo)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT O.IDAdObject as IDAdObject, O.ObjectGUID as ObjectGUID, SC.SchemaClassName as SchemaClassName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('objectSid'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS objectSid "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS name "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('sAMAccountName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SamAccountName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('primaryGroupID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS primaryGroupID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_02_ACCOUNTDISABLE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_02_ACCOUNTDISABLE "
            strSQL += "FROM Inventory I "
            strSQL += "    INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "    INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "    INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "    INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "    INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "    INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "    INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "    INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "    AND (UPPER(AN.Name) IN (UPPER('objectSid'), UPPER('primaryGroupID'), UPPER('distinguishedName'), upper('sAMAccountName'), UPPER('UAC_02_ACCOUNTDISABLE'), UPPER('name'))) "
            strSQL += "GROUP BY O.ObjectGUID "
            ' Sorted by the distinguishedName result column ignoring case. FindIndex in
            ' GetGroupProperties returns the first entry with a given DN, so this order decides
            ' which entry wins when two objects share a DN.
            strSQL += "ORDER BY UPPER(distinguishedName);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassADObjectInfo
                clsNewAttirbutes.IDAdObject = sRead.GetInt32(0)
                clsNewAttirbutes.ObjectGUID = sRead.GetString(1)
                ' SchemaClassName keeps its stored spelling; GetGroupProperties upper-cases it
                ' before every comparison.
                clsNewAttirbutes.SchemaClassName = sRead.GetString(2)
                clsNewAttirbutes.ObjectSID = sRead.GetString(3)
                clsNewAttirbutes.Name = sRead.GetString(4)
                clsNewAttirbutes.DistinguishedName = sRead.GetString(5)
                clsNewAttirbutes.SamAccountName = sRead.GetString(6)
                clsNewAttirbutes.PrimaryGroupID = sRead.GetString(7)
                clsNewAttirbutes.UAC_02_ACCOUNTDISABLE = sRead.GetString(8)
                ' The group counter starts at 0 and RiskLevel at 1, so GetGroupProperties can
                ' raise both while scanning groups; a list reused across calls keeps the raised
                ' values.
                clsNewAttirbutes.NumberOfGroupsThatIsMemberOf = 0
                clsNewAttirbutes.RiskLevel = 1
                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

#End Region

#Region "GET Inventory Information"

    ''' <summary>
    ''' Lists every stored inventory as [ID as text, ExecDateTime, Forest], ordered by the
    ''' ExecDateTime text descending. The date and forest strings can be passed back to
    ''' GetSelectedInventoryID to recover the ID.
    ''' </summary>
    Public Function GetInventoryInfo() As List(Of List(Of String))
        Dim lstResult As New List(Of List(Of String))
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try


            ' Generating SQLite query string
            strSQL = "SELECT IDInventory, ExecDateTime, Forest FROM Inventory ORDER BY ExecDateTime DESC;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim tmpList As New List(Of String)
                ' The ID is read as a 64-bit integer and turned into text, so the whole row is
                ' strings.
                tmpList.Add(sRead.GetInt64(0).ToString)
                tmpList.Add(sRead.GetString(1))
                tmpList.Add(sRead.GetString(2))
                lstResult.Add(tmpList)
                tmpList = Nothing
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Both arguments are upper-cased and compared with upper-cased columns, so the date must equal
    ''' the stored ExecDateTime text exactly apart from case, for example a value taken from
    ''' GetInventoryInfo. The result is 0 when nothing matches or either argument is Nothing, and
    ''' the last matching ID when several inventories share forest and time.
    ''' </summary>
    Public Function GetSelectedInventoryID(strSelectedInventoryForest As String, strSelectedInventoryDate As String) As Long
        Dim lngSelectedInventoryID As Long = 0
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try


            ' Generating SQLite query string
            strSQL = "SELECT IDInventory "
            strSQL += "FROM Inventory "
            strSQL += "WHERE UPPER(Forest) = @Forest "
            strSQL += "AND UPPER(ExecDateTime) = @ExecDateTime;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@Forest", strSelectedInventoryForest.ToUpper)
            sqLiteCmd.Parameters.AddWithValue("@ExecDateTime", strSelectedInventoryDate.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            If sRead.HasRows Then
                While sRead.Read()
                    lngSelectedInventoryID = sRead.GetInt64(0)
                End While
            End If
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lngSelectedInventoryID
    End Function

    ''' <summary>
    ''' Distinct forest names, one per forest however many inventories it has, sorted descending as
    ''' stored text.
    ''' </summary>
    Public Function GetInventoryForests() As List(Of String)
        Dim lstResult As New List(Of String)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "Select Forest FROM Inventory Group By Forest ORDER BY Forest DESC;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                lstResult.Add(sRead.GetString(0))
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' The lngIDInventory parameter hides the shared variable of the same name, so the inventory
    ''' queried is the argument. Each row holds twelve strings in the order commented below, with ''
    ''' for absent attributes and the GUID upper-cased.
    ''' </summary>
    Public Function GetNameOfUsers(lngIDInventory As Long) As List(Of List(Of String))
        Dim lstResult As New List(Of List(Of String))
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try
            ' Generating SQLite query string
            strSQL = "Select CAST (O.IDAdObject As TEXT) As IDAdObject, UPPER(O.ObjectGUID) As ObjectGUID, "
            ' Same CASE and MAX fold as GetUserProperties, with the same LEFT JOIN narrowing, so
            ' only users with at least one listed attribute appear.
            strSQL += "CASE When MAX(Case AN.Name When 'userPrincipalName' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'userPrincipalName' THEN AV.Value END) END AS userPrincipalName, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'name' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'name' THEN AV.Value END) END AS Name, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'mail' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'mail' THEN AV.Value END) END AS mail, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'displayName' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'displayName' THEN AV.Value END) END AS displayName, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'distinguishedName' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'distinguishedName' THEN AV.Value END) END AS distinguishedName, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'givenName' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'givenName' THEN AV.Value END) END AS givenName, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'mailNickname' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'mailNickname' THEN AV.Value END) END AS mailNickname, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'sAMAccountName' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'sAMAccountName' THEN AV.Value END) END AS sAMAccountName, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'cn' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'cn' THEN AV.Value END) END AS cn, "
            strSQL += "CASE WHEN MAX(CASE AN.Name WHEN 'sn' THEN AV.Value END) IS NULL THEN '' ELSE MAX(CASE AN.Name WHEN 'sn' THEN AV.Value END) END AS sn "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F            ON (I.IDInventory = F.IDInventory) "
            strSQL += "INNER JOIN Domain D            ON (F.IDForest = D.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "INNER JOIN ADObject O          ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "LEFT JOIN SchemaClass SC       ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "LEFT JOIN ADObjectAttribute A  ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "LEFT JOIN AttributeName AN     ON (A.IDName = AN.IDName) "
            strSQL += "LEFT JOIN AttributeValue AV    ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "AND UPPER(SC.SchemaClassName) = UPPER('user') "
            strSQL += "AND (AN.Name = 'userPrincipalName' OR AN.Name = 'name' OR AN.Name = 'mail' "
            strSQL += "  OR AN.Name = 'displayName' OR AN.Name = 'distinguishedName' "
            strSQL += "  OR AN.Name = 'givenName' OR AN.Name = 'mailNickname' "
            strSQL += "  OR AN.Name = 'sAMAccountName' OR AN.Name = 'cn' "
            strSQL += "  OR AN.Name = 'sn') "
            strSQL += "GROUP BY UPPER(O.ObjectGUID), UPPER(O.Name) "
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim lst As New List(Of String)
                lst.Add(sRead.GetString(0))     ' IDAdObject
                lst.Add(sRead.GetString(1))     ' ObjectGUID
                lst.Add(sRead.GetString(2))     ' UserPrincipalName
                lst.Add(sRead.GetString(3))     ' Name
                lst.Add(sRead.GetString(4))     ' Mail
                lst.Add(sRead.GetString(5))     ' DisplayName
                lst.Add(sRead.GetString(6))     ' DistinguishedName
                lst.Add(sRead.GetString(7))     ' GivenName
                lst.Add(sRead.GetString(8))     ' MailNickname
                lst.Add(sRead.GetString(9))     ' SAMAccountName
                lst.Add(sRead.GetString(10))     ' CN
                lst.Add(sRead.GetString(11))     ' SN
                ' Index 2 becomes a short logon name: an empty userPrincipalName is replaced by
                ' sAMAccountName at index 9, and otherwise the part before '@' is kept, so
                ' "abc@xyz" becomes "abc". An '@' at position 0 fails the > 0 test, and the value
                ' stays whole.
                If lst(2).Trim.Length = 0 Then
                    lst(2) = lst(9)
                Else
                    If lst(2).IndexOf("@") > 0 Then lst(2) = lst(2).Substring(0, lst(2).IndexOf("@"))
                End If
                lstResult.Add(lst)
                lst = Nothing
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Returns the 'name' value of the group in the given inventory that has an attribute value
    ''' ending in '-' followed by the primary group ID, or '' when no group matches. The inner query
    ''' picks the group's object ID by that tail match, and the outer query reads the object's name.
    ''' </summary>
    Public Function GetUserPrimaryGroup(lngParamIDInventory As Long, strParamPrimaryGroupID As String) As String
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Dim strResult As String = ""
        Try

            ' Generating SQLite query string
            strSQL = "SELECT AV.Value "
            strSQL += "FROM ADObjectAttribute A "
            strSQL += "INNER Join AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "INNER Join AttributeValue AV ON (AV.IDValue = A.IDValue) "
            strSQL += "WHERE A.IDAdObject = ("
            strSQL += "                       SELECT A.IDAdObject "
            strSQL += "                       From Inventory I "
            strSQL += "                       INNER Join Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "                       INNER Join Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "                       INNER Join DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "                       INNER Join ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "                       INNER Join SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            strSQL += "                       INNER Join ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            strSQL += "                       INNER Join AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "                       INNER Join AttributeValue AV ON (AV.IDValue = A.IDValue) "
            strSQL += "                       WHERE I.IDInventory = '" & lngParamIDInventory.ToString & "' "
            strSQL += "                         AND UPPER(S.SchemaClassName) = UPPER('group') "
            ' SUBSTR starting at LENGTH(value) - 3 keeps the last four characters, so a value
            ' ending in "-513" yields "-513", which equals '-' || '513'. The tail length comes
            ' from LENGTH('513') and is always four.
            strSQL += "                         AND SUBSTR(AV.Value,LENGTH(AV.Value)-(LENGTH('513'))) = '-' || @PrimaryGroupID)"
            strSQL += "And UPPER(AN.Name) = UPPER('name');"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            ' The ID arrives as text and is joined to '-' in SQL, so "513" and "0513" are
            ' different keys.
            sqLiteCmd.Parameters.AddWithValue("@PrimaryGroupID", If(strParamPrimaryGroupID, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                strResult = sRead.GetString(0)
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' Lists the group objects of lngIDInventory with objectSid, name and cn, plus the SID and RID
    ''' derived from objectSid. GetComputerAttributes finds a computer's primary group in this list
    ''' by RID.
    ''' </summary>
    Public Function GetPrimaryGroupInformation() As List(Of ClassPrimaryGroupInformation)
        Dim lstResult As New List(Of ClassPrimaryGroupInformation)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('objectSid'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS objectSid "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('cn'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            strSQL += "FROM Inventory I "
            strSQL += "    INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "    INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "    INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "    INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "    INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "    INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "    INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "    INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "    AND UPPER(SC.SchemaClassName) = UPPER('group') "
            strSQL += "    AND (UPPER(AN.Name) IN (UPPER('objectSid'), UPPER('name'), UPPER('cn'))) "
            strSQL += "GROUP BY O.ObjectGUID "
            strSQL += "ORDER BY UPPER(O.Name); "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassPrimaryGroupInformation
                ' IDAdObject is read as a 64-bit integer here, while several other readers use
                ' GetInt32 for the same column.
                clsNewAttirbutes.IDAdObject = sRead.GetInt64(0)
                clsNewAttirbutes.ObjectGUID = sRead.GetString(1)
                clsNewAttirbutes.ObjectSID = sRead.GetString(2)
                clsNewAttirbutes.Name = sRead.GetString(3)
                clsNewAttirbutes.Cn = sRead.GetString(4)
                clsNewAttirbutes.SID = GetSIDFromObjectSID(sRead.GetString(2))
                clsNewAttirbutes.RID = GetRIDFromObjectSID(sRead.GetString(2))

                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Counts distinct objects per schema class in lngIDInventory. The inner query yields one row
    ''' per object GUID, so an object stored by three controllers counts once; the outer query
    ''' groups by class name ignoring case, and COUNT(*) becomes NumADObjects. A NULL
    ''' ClassDescription becomes ''.
    ''' </summary>
    Public Function GetListOfSchemaObjects() As List(Of ClassSchemaObjects)
        Dim lstResult As New List(Of ClassSchemaObjects)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT SchemaClassName, IDSchemaClass, ClassDescription, COUNT(*) as NumADObjects "
            strSQL += "FROM ( "
            strSQL += "	SELECT S.SchemaClassName, S.IDSchemaClass, S.ClassDescription, O.ObjectGUID as ObjectGUID "
            strSQL += "	FROM Inventory I "
            strSQL += "	INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "	INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "	INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "	INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "	INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            strSQL += "	WHERE I.IDInventory = " & lngIDInventory.ToString.Trim & " "
            strSQL += "	GROUP BY O.ObjectGUID "
            strSQL += "	ORDER BY UPPER(S.SchemaClassName), O.Name "
            strSQL += "	) "
            strSQL += "GROUP BY UPPER(SchemaClassName) "
            strSQL += "ORDER BY UPPER(SchemaClassName); "


            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassSchemaObjects
                clsNewAttirbutes.SchemaClassName = sRead.GetString(0)
                clsNewAttirbutes.IDSchemaClass = sRead.GetInt64(1)
                clsNewAttirbutes.NumADObjects = sRead.GetInt64(3)
                If sRead.IsDBNull(2) Then
                    clsNewAttirbutes.ClassDescription = ""
                Else
                    clsNewAttirbutes.ClassDescription = sRead.GetString(2)
                End If

                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult

    End Function

    ''' <summary>
    ''' Returns the distinct attribute names, upper-cased, that any object of one schema class has
    ''' in one inventory, leaving out the listed descriptor, USN and UAC binary attributes.
    ''' GetObjectPropertiesValues upper-cases its name column the same way, so names from both can
    ''' be matched by plain string equality.
    ''' </summary>
    Public Function GetObjectPropertiesNames(intParamIDInventory As Integer, lngParamObjectTypeNum As Long) As List(Of String)
        Dim lstResult As New List(Of String)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT UPPER(AN.Name) "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            strSQL += "INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            strSQL += "INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            strSQL += "WHERE I.IDInventory = '" & intParamIDInventory.ToString.Trim & "'  "
            strSQL += " AND S.IDSchemaClass = " & lngParamObjectTypeNum.ToString & " "
            'Remove unwanted parameters from the list
            strSQL += " AND AN.Name NOT IN ('UAC_BinaryValue','uSNChanged','uSNCreated','nTSecurityDescriptor','msExchMailboxSecurityDescriptor')"
            strSQL += "GROUP BY UPPER(AN.Name) "
            strSQL += "ORDER BY UPPER(AN.Name); "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                lstResult.Add(sRead.GetString(0))
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Returns [upper GUID, upper name, value] for every attribute row of every object of one class
    ''' in one inventory, with the same exclusions as GetObjectPropertiesNames. Rows are not
    ''' grouped, so an object stored by two controllers contributes each attribute twice. The sort
    ''' keeps all rows of one object together, with names in order.
    ''' </summary>
    Public Function GetObjectPropertiesValues(intParamIDInventory As Integer, lngParamObjectTypeNum As Long) As List(Of List(Of String))
        Dim lstResult As New List(Of List(Of String))
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT UPPER(O.ObjectGUID), UPPER(AN.Name), AV.Value "
            strSQL += "FROM Inventory I "
            strSQL += "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            strSQL += "INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            strSQL += "INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            strSQL += "INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            strSQL += "INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            strSQL += "WHERE I.IDInventory = '" & intParamIDInventory.ToString.Trim & "'  "
            strSQL += " AND S.IDSchemaClass = '" & lngParamObjectTypeNum.ToString & "' "
            'Remove unwanted parameters from the list
            strSQL += " AND AN.Name NOT IN ('UAC_BinaryValue','uSNChanged','uSNCreated','nTSecurityDescriptor','msExchMailboxSecurityDescriptor')"
            strSQL += "ORDER BY UPPER(O.ObjectGUID), UPPER(AN.Name), AV.Value; "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim lstNewADObjectProperty As New List(Of String)
                lstNewADObjectProperty.Add(sRead.GetString(0))
                lstNewADObjectProperty.Add(sRead.GetString(1))
                lstNewADObjectProperty.Add(sRead.GetString(2))

                lstResult.Add(lstNewADObjectProperty)
                lstNewADObjectProperty = Nothing
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

    ''' <summary>
    ''' Lists every domain controller stored for the inventory, with its ID and name, in ID order.
    ''' </summary>
    Public Function GetInventoryDomainControllersNames(intParamIDInventory As Integer) As List(Of ClassDomainControllersAttributes)
        Dim lstResult As New List(Of ClassDomainControllersAttributes)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "Select DC.IDDomainController, DC.Name "
            strSQL += "From Inventory I "
            strSQL += "    INNER Join Forest F ON (F.IDInventory = I.IDInventory) "
            strSQL += "    INNER Join Domain D ON (D.IDForest = F.IDForest) "
            strSQL += "    INNER Join DomainController DC ON (DC.IDDomain = D.IDDomain) "
            strSQL += "WHERE I.IDInventory = '" & intParamIDInventory.ToString.Trim & "'  "
            strSQL += "ORDER BY DC.IDDomainController;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassDomainControllersAttributes
                clsNewAttirbutes.IDDomainController = sRead.GetInt32(0)
                clsNewAttirbutes.DomainControllerName = sRead.GetString(1)
                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function

#End Region

#Region "PRIVILEGED GROUPS"

    ''' <summary>
    ''' True when at least one WellKnownSIDs row has exactly this SID and RID and Privileged set.
    ''' Both parts must match, so a listed RID paired with an unlisted domain SID is not privileged.
    ''' The result is False when the query fails.
    ''' </summary>
    Public Function GetPrivilegedGroupConfirmation(strSID As String, strRID As String) As Boolean
        Dim boolResult As Boolean = False
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT COUNT(*) "
            strSQL += "FROM WellKnownSIDs "
            ' TRUE is SQLite's keyword for 1, so Privileged must be stored as 1 for a row to
            ' count.
            strSQL += "WHERE SID = @SID AND RID = @RID and Privileged = TRUE;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@SID", If(strSID, ""))
            sqLiteCmd.Parameters.AddWithValue("@RID", If(strRID, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                If sRead.GetInt32(0) > 0 Then boolResult = True
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return boolResult
    End Function

    ''' <summary>
    ''' Returns the SIDName for an exact SID and RID pair, or '' when the pair is not listed.
    ''' GetGroupProperties appends a non-empty result to a foreign security principal's name.
    ''' </summary>
    Public Function GetWellKnownSIDsSIDName(strSID As String, strRID As String) As String
        Dim strResult As String = ""
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT SIDName "
            strSQL += "FROM WellKnownSIDs "
            strSQL += "WHERE SID = @SID AND RID = @RID;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@SID", If(strSID, ""))
            sqLiteCmd.Parameters.AddWithValue("@RID", If(strRID, ""))
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                strResult = sRead.GetString(0)
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return strResult
    End Function
#End Region

#Region "Exchange Attributes"

    ''' <summary>
    ''' Builds one entry per object of class MSEXCHACTIVESYNCDEVICE in lngIDInventory from nineteen
    ''' folded attributes, read from index 2 to 20. It then derives the device owner from Path, a
    ''' text for the access state, and ages in days.
    ''' </summary>
    Public Function GetExchangeDevicesInformation() As List(Of ClassExchangeDeviceAttributes)
        Dim lstResult As New List(Of ClassExchangeDeviceAttributes)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('cn'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceAccessState'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceAccessState "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceAccessStateReason'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceAccessStateReason "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceEASVersion'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceEASVersion "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceFriendlyName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceFriendlyName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceIMEI'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceIMEI "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceMobileOperator'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceMobileOperator "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceModel'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceModel "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceOS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceOS "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceType'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceType "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchDeviceUserAgent'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchDeviceUserAgent "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchFirstSyncTime'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchFirstSyncTime "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MSExchUserDisplayName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSExchUserDisplayName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenCreated'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenCreated "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenChanged'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenChanged "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('Path'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS Path "
            strSQL += "FROM Inventory I "
            strSQL += "	INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "	INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "	INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "	INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "	INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "	INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "	INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "	INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "	AND UPPER(SC.SchemaClassName) = UPPER('MSEXCHACTIVESYNCDEVICE') "
            strSQL += "	AND (UPPER(AN.Name) IN (UPPER('name'), UPPER('cn'), UPPER('distinguishedName'), UPPER('MSExchDeviceAccessState'), UPPER('MSExchDeviceAccessStateReason'), UPPER('MSExchDeviceEASVersion'), "
            strSQL += "	UPPER('MSExchDeviceFriendlyName'), UPPER('MSExchDeviceID'), UPPER('MSExchDeviceIMEI'), UPPER('MSExchDeviceMobileOperator'), UPPER('MSExchDeviceModel'), "
            strSQL += "	UPPER('MSExchDeviceOS'), UPPER('MSExchDeviceType'), UPPER('MSExchDeviceUserAgent'), UPPER('MSExchFirstSyncTime'), "
            strSQL += "	UPPER('MSExchUserDisplayName'), UPPER('whenCreated'), UPPER('whenChanged'), UPPER('Path'))) "
            strSQL += "GROUP BY O.ObjectGUID "
            strSQL += "ORDER BY UPPER(O.Name); "

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassExchangeDeviceAttributes
                With clsNewAttirbutes
                    .IDAdObject = sRead.GetInt64(0)
                    .ObjectGUID = sRead.GetString(1)
                    .Name = sRead.GetString(2)
                    .Cn = sRead.GetString(3)
                    .DistinguishedName = sRead.GetString(4)
                    .MSExchDeviceAccessState = sRead.GetString(5)
                    .MSExchDeviceAccessStateReason = sRead.GetString(6)
                    .MSExchDeviceEASVersion = sRead.GetString(7)
                    .MSExchDeviceFriendlyName = sRead.GetString(8)
                    .MSExchDeviceID = sRead.GetString(9)
                    .MSExchDeviceIMEI = sRead.GetString(10)
                    .MSExchDeviceMobileOperator = sRead.GetString(11)
                    .MSExchDeviceModel = sRead.GetString(12)
                    ' An empty device OS is shown as "Unknown" rather than ''.
                    .MSExchDeviceOS = If(sRead.GetString(13).Length = 0, "Unknown", sRead.GetString(13))
                    .MSExchDeviceType = sRead.GetString(14)
                    .MSExchDeviceUserAgent = sRead.GetString(15)
                    .MSExchFirstSyncTime = sRead.GetString(16)
                    .MSExchUserDisplayName = sRead.GetString(17)
                    .whenCreated = sRead.GetString(18)
                    .whenChanged = sRead.GetString(19)
                    .Path = sRead.GetString(20)
                End With


                ' Populate the User Common Name and User Name
                Dim tmpPaths As String()
                ' Path is split on ',' and its third piece is taken as the owner's CN, with its
                ' first three characters cut off. Example: "CN=a,CN=b,CN=c,OU=d" gives "CN=c" and
                ' then "c". Path must have at least three pieces and the third must have at least
                ' three characters; otherwise an exception ends the read, and the devices read so
                ' far are returned.
                tmpPaths = clsNewAttirbutes.Path.Split(",")
                clsNewAttirbutes.DeviceUserCommonName = tmpPaths(2)
                clsNewAttirbutes.DeviceUserName = clsNewAttirbutes.DeviceUserCommonName.Substring(3)

                ' Populate the Access State Description
                Select Case clsNewAttirbutes.MSExchDeviceAccessState
                    ' Only "1", "2" and "3" get a description; any other state leaves the
                    ' description as the new instance has it.
                    Case "1"
                        clsNewAttirbutes.MSExchDeviceAccessStateDescription = "Allowed"
                    Case "2"
                        clsNewAttirbutes.MSExchDeviceAccessStateDescription = "Blocked"
                    Case "3"
                        clsNewAttirbutes.MSExchDeviceAccessStateDescription = "Quarantined"
                End Select
                ' A date that does not parse gives 0 days instead of an exception, here and for
                ' whenCreated and whenChanged below.
                If IsDate(clsNewAttirbutes.MSExchFirstSyncTime) Then
                    Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttirbutes.MSExchFirstSyncTime)
                    clsNewAttirbutes.NumberOfDaysAfterFirstSync = ts.TotalDays
                Else
                    clsNewAttirbutes.NumberOfDaysAfterFirstSync = 0
                End If

                ' Populate the 'NumberOfDaysAfterBeingCreated' value
                If IsDate(clsNewAttirbutes.whenCreated) Then
                    Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttirbutes.whenCreated)
                    clsNewAttirbutes.NumberOfDaysAfterBeingCreated = ts.TotalDays
                Else
                    clsNewAttirbutes.NumberOfDaysAfterBeingCreated = 0
                End If

                ' Populate the 'NumberOfDaysAfterBeingChanged' value
                If IsDate(clsNewAttirbutes.whenChanged) Then
                    Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttirbutes.whenChanged)
                    clsNewAttirbutes.NumberOfDaysAfterBeingChanged = ts.TotalDays
                Else
                    clsNewAttirbutes.NumberOfDaysAfterBeingChanged = 0
                End If

                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return lstResult
    End Function
#End Region

#Region "OU Audit Functions"

    ''' <summary>
    ''' Builds one entry per organizationalUnit object in lngIDInventory from seven folded
    ''' attributes, with ages in days that are 0 when a date does not parse.
    ''' </summary>
    Public Function GetOrganizationalUnitsInformation() As List(Of ClassOrganizationalUnitsAttributes)
        Dim lstResult As New List(Of ClassOrganizationalUnitsAttributes)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ou'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ou "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenCreated'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenCreated "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('whenChanged'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenChanged "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('Path'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS Path "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('description'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS description "
            strSQL += "FROM Inventory I "
            strSQL += "	INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "	INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "	INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "	INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "	INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "	INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "	INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "	INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "WHERE I.IDInventory  = " & lngIDInventory.ToString & " AND "
            strSQL += "	UPPER(SC.SchemaClassName) = UPPER('organizationalUnit') AND "
            strSQL += "	(UPPER(AN.Name) IN (UPPER('name'), UPPER('distinguishedName'), UPPER('ou'), UPPER('whenCreated'), UPPER('whenChanged'), UPPER('Path'), UPPER('description'))) "
            strSQL += "GROUP BY O.ObjectGUID "
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassOrganizationalUnitsAttributes
                With clsNewAttirbutes
                    .IDAdObject = sRead.GetInt64(0)
                    .ObjectGUID = sRead.GetString(1)
                    .Name = sRead.GetString(2)
                    .DistinguishedName = sRead.GetString(3)
                    .OU = sRead.GetString(4)
                    .whenCreated = sRead.GetString(5)
                    .whenChanged = sRead.GetString(6)
                    .Path = sRead.GetString(7)
                    .Description = sRead.GetString(8)
                    ' Each OU's GUID list starts empty; nothing in this function adds to it.
                    .lstOrganizationalUnitObjectsGUID = New List(Of String)
                End With
                If IsDate(clsNewAttirbutes.whenCreated) Then
                    Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttirbutes.whenCreated)
                    clsNewAttirbutes.NumberOfDaysAfterBeingCreated = ts.TotalDays
                Else
                    clsNewAttirbutes.NumberOfDaysAfterBeingCreated = 0
                End If
                If IsDate(clsNewAttirbutes.whenChanged) Then
                    Dim ts As TimeSpan = Now - Convert.ToDateTime(clsNewAttirbutes.whenChanged)
                    clsNewAttirbutes.NumberOfDaysAfterBeingChanged = ts.TotalDays
                Else
                    clsNewAttirbutes.NumberOfDaysAfterBeingChanged = 0
                End If
                lstResult.Add(clsNewAttirbutes)
            End While

            sRead = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return lstResult
    End Function

    ''' <summary>
    ''' Lists every object of lngIDInventory whose folded distinguishedName contains 'OU=' (INSTR is
    ''' case-sensitive). Each entry carries the parent GUID, upper-cased class, name, DN, creation
    ''' and change dates, and an enabled or disabled marker. The inner query folds attributes per
    ''' GUID; the outer query filters on the folded DN, which exists only after grouping.
    ''' </summary>
    Public Function GetOrganizationalUnitsObjects() As List(Of ClassOrganizationalUnitsMembers)
        Dim lstResult As New List(Of ClassOrganizationalUnitsMembers)
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT * "
            strSQL += "FROM ( "
            strSQL += "	SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID, O.ObjectParentGUID as ObjectParentGUID, UPPER(SC.SchemaClassName) "
            strSQL += "	, MAX(IIF(UPPER(AN.name)=UPPER('name'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += "	, MAX(IIF(UPPER(AN.name)=UPPER('distinguishedName'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS distinguishedName "
            strSQL += "	, MAX(IIF(UPPER(AN.name)=UPPER('UAC_02_ACCOUNTDISABLE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS Disable "
            strSQL += "   , MAX(IIF(UPPER(AN.name)=UPPER('whenCreated'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenCreated "
            strSQL += "   , MAX(IIF(UPPER(AN.name)=UPPER('whenChanged'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS whenChanged "
            strSQL += "	FROM Inventory I "
            strSQL += "		INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += "		INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += "		INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += "		INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += "		INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += "		INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += "		INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += "		INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            strSQL += "   WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            strSQL += "	GROUP BY O.ObjectGUID "
            strSQL += "	ORDER BY SC.SchemaClassName, UPPER(O.Name)) as R "
            strSQL += "WHERE INSTR(R.distinguishedName,'OU=')>0;"

            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                Dim clsNewAttirbutes As New ClassOrganizationalUnitsMembers
                With clsNewAttirbutes
                    ' SELECT * returns the inner columns in order, so index 6 is the Disable
                    ' value, read last to set Status, and indexes 7 and 8 are the dates.
                    .IDAdObject = sRead.GetInt64(0)
                    .ObjectGUID = sRead.GetString(1)
                    .ObjectParentGUID = sRead.GetString(2)
                    .SchemaClassName = sRead.GetString(3)
                    .Name = sRead.GetString(4)
                    .DistinguishedName = sRead.GetString(5)
                    .whenCreated = sRead.GetString(7)
                    .whenChanged = sRead.GetString(8)
                    ' Status is "[E]" for a flag of "0" and "[D]" for "1". It is "-" for anything
                    ' else, including '' for objects without the UAC attribute.
                    Select Case sRead.GetString(6)
                        Case "0"
                            .Status = "[E]"
                        Case "1"
                            .Status = "[D]"
                        Case Else
                            .Status = "-"
                    End Select
                End With

                lstResult.Add(clsNewAttirbutes)
            End While
            sRead = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return lstResult
    End Function

    ''' <summary>
    ''' Reads the enabled and disabled risk levels and descriptions for a class and test name, both
    ''' matched ignoring case, narrowed to an attribute only when strAttribute is non-empty. With no
    ''' match, the result is a fresh ClassRiskLevelAndDescription with its defaults; with several
    ''' matches, the last row read wins.
    ''' </summary>
    Public Function GetTestRiskLevel(strClass As String, strTestName As String, Optional strAttribute As String = "") As ClassRiskLevelAndDescription
        Dim clsResult As New ClassRiskLevelAndDescription
        Dim strSQL As String = ""
        Dim sqLiteCmd As SqliteCommand
        Dim sRead As SqliteDataReader

        Try

            ' Generating SQLite query string
            strSQL = "SELECT TestRiskLevel_Enabled,TestRiskDescription_Enabled,TestRiskLevel_Disable,TestRiskDescription_Disable "
            strSQL += "FROM ClassAttributeRiskLevel "
            strSQL += "WHERE UPPER(Class) = @Class "
            strSQL += "AND UPPER(TestName) = @TestName "
            ' The Attribute condition and its parameter are added under the same test and must
            ' stay in step, since a placeholder with no parameter value makes the command fail.
            If strAttribute.Length > 0 Then strSQL += "AND UPPER(Attribute) = @Attribute "
            strSQL += ";"


            ' Executing SQLite query
            sqLiteCmd = New SqliteCommand(strSQL, sqlDBConnection)
            sqLiteCmd.Parameters.AddWithValue("@Class", strClass.ToUpper)
            sqLiteCmd.Parameters.AddWithValue("@TestName", strTestName.ToUpper)
            If strAttribute.Length > 0 Then sqLiteCmd.Parameters.AddWithValue("@Attribute", strAttribute.ToUpper)
            sRead = sqLiteCmd.ExecuteReader()

            ' Check if got any rows
            While sRead.Read()
                ' TestRiskLevel_Enabled,TestRiskDescription_Enabled,TestRiskLevel_Disable,TestRiskDescription_Disable
                clsResult = New ClassRiskLevelAndDescription
                ' Both levels are read as 32-bit integers and both descriptions as text, in the
                ' order of the SELECT list.
                clsResult.TestRiskLevel_Enabled = sRead.GetInt32(0)
                clsResult.TestRiskDescription_Enabled = sRead.GetString(1)
                clsResult.TestRiskLevel_Disabled = sRead.GetInt32(2)
                clsResult.TestRiskDescription_Disabled = sRead.GetString(3)
            End While
            sRead = Nothing

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try

        Return clsResult
    End Function


#End Region

End Module
